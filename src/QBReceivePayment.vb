' Applies a credit memo to a customer's open invoices in QuickBooks through QBFC request and
' response objects, and prepares and checks the invoice list first. ProcessFile reads a
' comma-separated file into a table of InvoiceReference and ApplyAmount rows.
' OpenInvoiceListisValid then adds Txnid, ErrorMsg, TxnInQB and OpenBalance columns and fills them
' row by row through UpdateInvoice_Row_with_QB_data, which looks each reference up in a local
' tblinvoices table. DoReceivePaymentAdd reads the Txnid column that this lookup fills and sends
' ReceivePaymentAdd requests of up to 100 applied invoices each over the connection held by
' QBFunctions. The long steps report progress on the shared frmMultiStepStatus form, and problems
' are either logged or shown in an ErrorMessage dialog.
Imports QBFC13Lib
Imports System.IO
Public Class QBReceivePayment
    Private mQBSession As QBSessionManager
    Private mQBFunctions As QBFunctions
    Private mQBInvoiceManagement As QBInvoiceManagement

    ''' <summary>
    ''' Cancel flag held for the caller through the setter and getter below; it starts as False for
    ''' each new instance.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Status form shared with the caller; every long-running method here writes to its progress
    ''' bar, labels and record counter, so it must be set before any of them runs.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus
    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub
    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function
    ''' <summary>
    ''' Keeps the QuickBooks helper and its connection, builds an invoice manager over the same
    ''' helper, and stores the status form. lQBFunctions must already hold a connection, because
    ''' QBConnection is read here and later used for DoRequests.
    ''' </summary>
    Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mQBInvoiceManagement = New QBInvoiceManagement(mQBFunctions)
        mMultistepStatus = lMultistepStatus
    End Sub

    ''' <summary>
    ''' Applies the credit memo to the open invoices, sending the requests to QuickBooks in batches of 100 invoices.
    ''' </summary>
    Public Sub DoReceivePaymentAdd(ByVal strARAccountlistid As String, ByVal strCustomerListid As String, ByVal CreditMemoTxnid As String, ByVal decCreditAmount As Decimal, ByVal dtOpenInvoices As DataTable)
        ' An ApplicationException raised inside is only logged and the sub returns normally; any
        ' other exception is logged and rethrown as an ApplicationException that carries only the
        ' message text.
        Try
            ' Index of the last row handled; it is kept after the inner loop so the log file names
            ' and the status text can show how far each batch reached.
            Dim iMyStartcounter As Int16
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = 0
            mMultistepStatus.CurrentRecordNumber.Visible = True
            mMultistepStatus.lblDataType.Visible = True

            ' The row count is assigned as text and converted back to Integer implicitly, so the
            ' bar ends full after one step per row.
            mMultistepStatus.MyProgressBar.Maximum = dtOpenInvoices.Rows.Count.ToString
            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.lblMaximumRecord.Text = dtOpenInvoices.Rows.Count.ToString

            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            ' The outer loop counts batches of 100 rows. For 250 rows, 250 \ 100 = 2, so lcLoop
            ' runs 0, 1 and 2, covering rows 0-99, 100-199 and 200-249. With exactly 200 rows a
            ' third pass finds no rows and builds a request with no applied amounts, which the
            ' AppliedAmount check below leaves unsent.
            For lcLoop As Integer = 0 To dtOpenInvoices.Rows.Count \ 100
                Dim requestMsgSet As IMsgSetRequest

                ' Each batch gets a fresh message set, so each ReceivePaymentAdd is sent and
                ' answered on its own.
                requestMsgSet = mQBFunctions.SetRequestObject(True, 13, 0)

                mMultistepStatus.lblDataType.Text = "Building request to apply credits"
                ' One ReceivePaymentAdd is built per batch, for the given customer and A/R
                ' account, with RefNumber "Imported"; every invoice row in the batch becomes an
                ' applied transaction under it.
                Dim receivePaymentAdd As IReceivePaymentAdd = requestMsgSet.AppendReceivePaymentAddRq()
                receivePaymentAdd.CustomerRef.ListID.SetValue(strCustomerListid)
                ' Now is turned into text and parsed back, and only its short date text is passed
                ' to SetValue, so the time of day is dropped and the date follows the current
                ' culture's format.
                receivePaymentAdd.TxnDate.SetValue(Date.Parse(Now).ToShortDateString)
                receivePaymentAdd.RefNumber.SetValue("Imported")
                receivePaymentAdd.ARAccountRef.ListID.SetValue(strARAccountlistid)
                Dim counter As Integer
                ' Row index is lcLoop * 100 + counter, so batch 2 with counter 5 handles row 205.
                For counter = 0 To 99
                    iMyStartcounter = (lcLoop * 100) + counter


                    ' Ends the last, partial batch at the end of the table.
                    If iMyStartcounter >= dtOpenInvoices.Rows.Count Then Exit For

                    mMultistepStatus.MyProgressBar.PerformStep()
                    mMultistepStatus.CurrentRecordNumber.Text = iMyStartcounter + 1
                    mMultistepStatus.Refresh()

                    Dim r As DataRow
                    r = dtOpenInvoices.Rows(iMyStartcounter)
                    Dim appliedtoTxnAdd As IAppliedToTxnAdd = receivePaymentAdd.ORApplyPayment.AppliedToTxnAddList.Append()
                    ' Txnid must already have been filled by the invoice lookup; the row value is
                    ' passed to SetValue as an Object.
                    appliedtoTxnAdd.TxnID.SetValue(r("Txnid"))
                    ' Each applied invoice carries a single SetCredit that draws its ApplyAmount
                    ' from the one credit memo.
                    Dim setCredit As ISetCredit = appliedtoTxnAdd.SetCreditList.Append()
                    setCredit.CreditTxnID.SetValue(CreditMemoTxnid)
                    ' ApplyAmount is stored as text by ProcessFile, so it is parsed as a Double
                    ' with the current culture; text that is not a number throws here and reaches
                    ' the outer Catch.
                    setCredit.AppliedAmount.SetValue(Double.Parse(r("ApplyAmount").ToString()))
                Next
                '3293 Adding in error handling here since The log file wasn't showing the actual changes made to the request msgset before
                'the doRequests was called
                If requestMsgSet.ToXMLString().Contains("<AppliedAmount>") Then
                    ' A batch is sent only when its XML holds at least one AppliedAmount. Request
                    ' and response XML are saved under names built from the last row index, for
                    ' example 199_msgset_request.xml and 199msgset_response.xml for rows 100-199.
                    WriteXMLtoLogDirectory(requestMsgSet.ToXMLString, iMyStartcounter.ToString & "_msgset_request.xml")
                    writeOutToLog("CustomImport - No trouble up building the request msgset for the payment application")

                    mMultistepStatus.lblDataType.Text = "Applying credits to your invoices up to:" & iMyStartcounter.ToString
                    ' Sends the batch synchronously. If a later batch fails, the earlier batches
                    ' have already been sent, and the sub exits without sending the rest.
                    Dim responseMsgset As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(requestMsgSet)
                    WriteXMLtoLogDirectory(responseMsgset.ToXMLString, iMyStartcounter.ToString & "msgset_response.xml")
                    writeOutToLog("CustomImport -  Finished dorequest to QB in DoReceivePaymentadd")

                    Dim qbResponse As IResponse = Nothing
                    ' CheckQBResponseForErrors returns False on a problem and passes the failing
                    ' response back through qbResponse. A nonzero status code shows the dialog and
                    ' exits the whole sub, while a zero code lets the loop go on to the next
                    ' batch.
                    If Not QBFunctions.CheckQBResponseForErrors(responseMsgset, mQBFunctions.MyQuickBooksCountry, qbResponse) Then
                        Dim oErr As Integer = qbResponse.StatusCode
                        Dim sErr As String = qbResponse.StatusMessage
                        Dim sErrorSeverity As String = qbResponse.StatusSeverity

                        ' oErr is converted to Boolean, so any nonzero code counts as a failure.
                        If oErr Then
                            Dim myError As New ErrorMessage
                            myError.imgErrortype.Image = My.Resources.imgError
                            myError.lblHeader.Text = "Darn, it seems QuickBooks didn't like our request to apply credits. " & vbCrLf &
                                " QB returned status= " & sErrorSeverity
                            myError.txtErrorMessage.Text = "Error code#: " & oErr.ToString & vbCrLf & sErr
                            myError.ShowDialog()
                            myError.Dispose()
                            Exit Sub
                        End If
                    End If

                End If
            Next
        Catch ex As ApplicationException
            writeOutToLog(ex, True, "90:Failure while getting response from QuickBooks.")
        Catch ex As Exception
            writeOutToLog(ex, True, "93:Failure while geting response from QuickBooks.")
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one ReceivePaymentAdd with the same header fields as DoReceivePaymentAdd to a
    ''' message set the caller supplies, but puts every row of the table into it with no 100-row
    ''' batching and no progress output; the caller must send the set. Each row needs Txnid, and
    ''' ApplyAmount must parse as a Double.
    ''' </summary>
    Public Sub BuildReceivePaymentAddRequest(ByVal requestMsgSet As IMsgSetRequest, ByVal strARAccountlistid As String, ByVal strCustomerListid As String, ByVal CreditMemoTxnid As String, ByVal decCreditAmount As Decimal, ByVal dtOpenInvoices As DataTable)
        'Set field value for TxnDate
        Dim receivePaymentAdd As IReceivePaymentAdd = requestMsgSet.AppendReceivePaymentAddRq()
        receivePaymentAdd.CustomerRef.ListID.SetValue(strCustomerListid)
        receivePaymentAdd.TxnDate.SetValue(Date.Parse(Now).ToShortDateString)
        receivePaymentAdd.RefNumber.SetValue("Imported")
        receivePaymentAdd.ARAccountRef.ListID.SetValue(strARAccountlistid)

        ' The AppliedToTxn entries follow the order of the table rows.
        For Each dr As DataRow In dtOpenInvoices.Rows
            Dim appliedtoTxnAdd As IAppliedToTxnAdd = receivePaymentAdd.ORApplyPayment.AppliedToTxnAddList.Append()
            appliedtoTxnAdd.TxnID.SetValue(dr("Txnid"))
            Dim setCredit As ISetCredit = appliedtoTxnAdd.SetCreditList.Append()
            setCredit.CreditTxnID.SetValue(CreditMemoTxnid)
            setCredit.AppliedAmount.SetValue(Double.Parse(dr("ApplyAmount").ToString()))
        Next
    End Sub

    ''' <summary>
    ''' Walks each response in the set and casts ReceivePaymentAdd details to IReceivePaymentRet. It
    ''' returns early on a null set, a null list or a null detail, returns nothing and changes no
    ''' state; any exception while reading is logged and rethrown as an ApplicationException.
    ''' </summary>
    Public Sub WalkReceivePaymentAddRs(ByVal responseMsgSet As IMsgSetResponse)
        If (responseMsgSet Is Nothing) Then
            Return
        End If
        Try
            Dim responseList As IResponseList = responseMsgSet.ResponseList
            If (responseList Is Nothing) Then
                Return
            End If
            'Get the response at the specific index - It should match the order in which the transactions
            'were sent in the request XML message i.e. txn # 1 in the response is for the txn # 1 in request
            Dim i As Integer
            For i = 0 To responseList.Count - 1
                Dim response As IResponse = responseList.GetAt(i)
                'check the status code and severity - include conditionIds here for comparison to what status to expect
                If (response.StatusCode >= 0) Then
                    If ((Not response.Detail Is Nothing) AndAlso (response.Type.GetValue() = ENResponseType.rtReceivePaymentAddRs)) Then
                        Dim receivePaymentRet As IReceivePaymentRet = response.Detail
                        ' Return ends the whole walk, not just this entry.
                        If (receivePaymentRet Is Nothing) Then
                            Return
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            writeOutToLog(ex, False, "Error reading the results from QuickBooks")
            Throw New ApplicationException("Error readin the results from QuickBooks. Error message is:" & ex.Message.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' This code is replaced in UpdateInvoice_Row_with_QB_data with code that uses the dsData sql database to check on invoices
    ''' rather than checking directly against QB connection.  This should improve performance by an order of magnitude.
    ''' 
    ''' </summary>
    ''' <param name="dr">A Data Row containing a InvoiceReference, and sQBBatchCode (Used to match to search and select invoices for a customer</param>
    Public Sub OLD_UpdateInvoice_Row_with_QB_data(ByVal dr As DataRow, ByVal strARAccountListId As String, ByVal strCustomerListid As String)
        Dim requestMsgSet As IMsgSetRequest
        Dim response As IResponse = Nothing

        ' Sends one InvoiceQuery per row, filtered by the row's InvoiceReference, so each row
        ' costs a round trip to QuickBooks.
        requestMsgSet = mQBFunctions.SetRequestObject(True, 13, 0)
        Dim responseMsgSet As IMsgSetResponse
        Dim invoiceRetList As IInvoiceRetList = Nothing
        Dim invoiceRet As IInvoiceRet = Nothing


        Dim oErr As Integer
        Dim sErr As String
        Dim sErrorSeverity As String

        ' ErrorMsg is reset first so the append logic below can tell whether an earlier check has
        ' already written a message.
        dr("ErrorMsg") = ""
        requestMsgSet.AppendInvoiceQueryRq.ORInvoiceQuery.RefNumberList.Add(dr("InvoiceReference"))
        responseMsgSet = mQBFunctions.QBConnection.DoRequests(requestMsgSet)
        If Not QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, response) Then
            oErr = response.StatusCode
            sErr = response.StatusMessage
            sErrorSeverity = response.StatusSeverity
            ' Status 500 is handled as a missing invoice: TxnInQB is N, OpenBalance is 0 and no
            ' exception is raised. Any other nonzero code throws, with doubled quote pairs in the
            ' message shown as <empty>.
            If oErr = 500 Then
                dr("ErrorMsg") = "Invoice does not exist"
                dr("TxnInQB") = "N"
                dr("OpenBalance") = 0
                Exit Sub
            ElseIf oErr Then
                Throw New Exception("Error: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf _
                   & "StatusCode: " & oErr & vbCrLf & vbCrLf _
                   & "StatusMessage: " & sErr.Replace("""""", "<empty>") & vbCrLf & vbCrLf _
                   & "StatusSeverity: " & sErrorSeverity)
            End If
        Else
            Try

                ' Any response type other than InvoiceQueryRs throws an ApplicationException,
                ' which the Catch below turns into an ErrorMsg on the row.
                If response.Type.GetValue = ENResponseType.rtInvoiceQueryRs Then
                    'Upcast to the corresponding response type - obtains by calling response.Detail
                    invoiceRetList = response.Detail
                    If invoiceRetList Is Nothing Then
                        dr("ErrorMsg") = "Invoice does not exist"
                        dr("TxnInQB") = "N"
                        dr("OpenBalance") = 0
                        Exit Sub
                    End If

                    'Get the number of returned entities (Invoice Ret)
                    If invoiceRetList.Count = 1 Then
                        invoiceRet = invoiceRetList.GetAt(0)
                        dr("TxnInQB") = "Y"
                        dr("Txnid") = invoiceRet.TxnID.GetValue
                        dr("OpenBalance") = invoiceRet.BalanceRemaining.GetValue
                        If invoiceRet.BalanceRemaining.GetValue = 0 Then
                            dr("ErrorMsg") = "Invalid invoice - open balance is 0"
                        End If
                        If invoiceRet.CustomerRef.ListID.GetValue <> strCustomerListid Then
                            Dim strErrormsg As String
                            strErrormsg = "Oops, wrong customer. Invoice belongs to:" & invoiceRet.CustomerRef.FullName.GetValue
                            If dr("ErrorMsg") = "" Then
                                dr("ErrorMsg") = strErrormsg
                            Else
                                dr("ErrorMsg") = dr("ErrorMsg") + " /// " & strErrormsg
                            End If
                        End If
                        If invoiceRet.ARAccountRef.ListID.GetValue <> strARAccountListId Then
                            Dim strErrormsg As String
                            strErrormsg = "Invalid invoice - in a different AR account then your credit memo. QB says that invoice is in the A/R account named " & vbCrLf _
                                & invoiceRet.ARAccountRef.FullName.GetValue & vbCrLf
                            If dr("ErrorMsg") = "" Then
                                dr("ErrorMsg") = strErrormsg
                            Else
                                dr("ErrorMsg") = dr("ErrorMsg") + " /// " & strErrormsg
                            End If

                        End If
                    Else
                        'Unusual case
                        Dim myError As New ErrorMessage
                        ' Any count other than one shows a dialog and exits without AcceptChanges.
                        myError.imgErrortype.Image = My.Resources.imgError
                        myError.lblHeader.Text = "Trouble in paradise. " & vbCrLf &
                            " More than 1 invoice returned  with invoice # " & dr("InvoiceReference").ToString
                        myError.txtErrorMessage.Text = " Update your import file and re-process..."
                        myError.ShowDialog()
                        myError.Dispose()
                        Exit Sub

                    End If
                Else
                    Throw New ApplicationException("Code issue, call support and report")
                End If
                ' AcceptChanges commits the row's edits, so the row's state reads as unchanged
                ' afterwards.
                dr.AcceptChanges()
            Catch ex As Exception
                writeOutToLog(ex)
                ' A read error becomes an ErrorMsg on the row, which makes OpenInvoiceListisValid
                ' return False for the list.
                dr("ErrorMsg") = "Error reading the invoice from QuickBooks: " & ex.Message
            End Try
        End If

    End Sub
    ''' <summary>
    ''' As of 3293 code fix updated code to use data base lookup to dsData instead of checking QB for invoice info.
    ''' </summary>
    Public Sub UpdateInvoice_Row_with_QB_data(ByVal dr As DataRow, ByVal strARAccountListId As String, ByVal strCustomerListid As String)
        ' Reads invoice data from the local tblinvoices table in the database named by
        ' My.Settings.dsTmpFile, without a QuickBooks round trip, and fills TxnInQB, Txnid,
        ' OpenBalance and ErrorMsg on the row.
        Dim dtCustomerInvoice As DataTable

        dr("ErrorMsg") = ""


        ' Single quotes in the reference are doubled, so AB'12 becomes AB''12 and stays inside the
        ' SQL string literal.
        dtCustomerInvoice = getDatabaseRecords("select * from tblinvoices where RefNumber = '" & dr("InvoiceReference").ToString.Replace("'", "''") & "'", My.Settings.dsTmpFile)

        ' No match marks the row as not in QuickBooks with a zero balance and returns before
        ' AcceptChanges.
        If dtCustomerInvoice.Rows.Count = 0 Then

            dr("ErrorMsg") = "Invoice does not exist"
            dr("TxnInQB") = "N"
            dr("OpenBalance") = 0
            Exit Sub


        ElseIf dtCustomerInvoice.Rows.Count = 1 Then
            Dim LcRow As DataRow = dtCustomerInvoice.Rows(0)
            dr("TxnInQB") = "Y"
            dr("Txnid") = LcRow("TxnID").ToString
            dr("OpenBalance") = LcRow("BalanceRemaining").ToString
            ' The BalanceRemaining text is compared with 0 through implicit numeric conversion, so
            ' "0.00" also counts as zero; empty or non-numeric text throws to the caller.
            If LcRow("BalanceRemaining").ToString = 0 Then
                dr("ErrorMsg") = "Invalid invoice - open balance is 0"
            End If
            ' Customer and A/R account mismatches are appended after " /// " to any earlier
            ' message; both messages show the stored list IDs.
            If LcRow("CustomerRefID").ToString <> strCustomerListid Then
                Dim strErrormsg As String
                strErrormsg = "Oops, wrong customer. Invoice belongs to:" & LcRow("CustomerRefID").ToString
                If dr("ErrorMsg") = "" Then
                    dr("ErrorMsg") = strErrormsg
                Else
                    dr("ErrorMsg") = dr("ErrorMsg") + " /// " & strErrormsg
                End If
            End If
            If LcRow("ARAccountListID").ToString <> strARAccountListId Then
                Dim strErrormsg As String
                strErrormsg = "Invalid invoice - in a different AR account then your credit memo. QB says that invoice is in the A/R account named " & vbCrLf _
                   & LcRow("ARAccountListID").ToString & vbCrLf
                If dr("ErrorMsg") = "" Then
                    dr("ErrorMsg") = strErrormsg
                Else
                    dr("ErrorMsg") = dr("ErrorMsg") + " /// " & strErrormsg
                End If

            End If
        Else
            'Unusual case
            Dim myError As New ErrorMessage
            ' Two or more rows with the same RefNumber show a dialog and exit; the row keeps the
            ' empty ErrorMsg set above and is not committed.
            myError.imgErrortype.Image = My.Resources.imgError
            myError.lblHeader.Text = "Trouble in paradise. " & vbCrLf &
                " More than 1 invoice returned  with invoice # " & dr("InvoiceReference").ToString
            myError.txtErrorMessage.Text = " Update your import file and re-process..."
            myError.ShowDialog()
            myError.Dispose()
            Exit Sub

        End If
        dr.AcceptChanges()
    End Sub

    ''' <summary>
    ''' This function will read in a file containing invoice refnumbers and the amount they will partially be credited
    ''' </summary>
    ''' <param name="strfilepath"></param>
    Public Function ProcessFile(ByVal strfilepath As String) As DataTable
        ' Both columns are untyped, so they hold strings; ApplyAmount is parsed to a number only
        ' later.
        Dim mydatatable As New DataTable

        mydatatable.Columns.Add("InvoiceReference")
        mydatatable.Columns.Add("ApplyAmount")
        Try
            If IO.File.Exists(strfilepath) Then
                Using objReader1 As New System.IO.StreamReader(strfilepath)
                Dim mystring As String = ""
                Dim r As DataRow
                ' Reads until end of file or the first blank line; anything after a blank line is
                ' ignored.
                Do While objReader1.Peek() <> -1
                    mystring = objReader1.ReadLine()
                    If Trim(mystring) = "" Then
                        Exit Do
                    End If

                    ' Only the first two comma-separated fields are used: "INV100,25.50" gives
                    ' InvoiceReference INV100 and ApplyAmount 25.50. Extra fields are dropped, and
                    ' a line without a comma throws IndexOutOfRangeException, so the function
                    ' returns Nothing.
                    Dim words As String() = mystring.Split(New Char() {","c})
                    r = mydatatable.NewRow

                    r("InvoiceReference") = words(0).ToString
                    r("ApplyAmount") = words(1).ToString
                    mydatatable.Rows.Add(r)
                Loop
                End Using
            Else
                ' A missing file is thrown and caught just below, so the caller gets Nothing
                ' rather than an exception.
                Throw New ApplicationException(strfilepath & " does not exist!")
            End If
            Return mydatatable
        Catch ex As Exception
            writeOutToLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds the lookup columns, runs UpdateInvoice_Row_with_QB_data on each row and sums
    ''' ApplyAmount. It returns True only when no row has an ErrorMsg and, if an expected total was
    ''' given, the sum equals it. On normal completion decInvoicesCreditAmount is set to the sum in
    ''' every branch.
    ''' </summary>
    Public Function OpenInvoiceListisValid(ByRef dtOpeninvoicelist As DataTable, ByRef decExpectedtotal As Decimal, ByRef decInvoicesCreditAmount As Decimal, ByVal strARAccountListId As String, ByVal strCustomerListid As String) As Boolean
        ' Becomes True once any row carries an ErrorMsg, and a True value makes the function
        ' return False.
        Dim isValidInvoicelist As Boolean = False
        Try
            Dim decTotalInvoiceBalance As Decimal = 0
            ' Columns.Add throws if a column already exists, so a table can pass through here only
            ' once; that exception is not an ApplicationException, so it is logged and the
            ' function returns False.
            dtOpeninvoicelist.Columns.Add("Txnid")
            dtOpeninvoicelist.Columns.Add("ErrorMsg")
            dtOpeninvoicelist.Columns.Add("TxnInQB")
            dtOpeninvoicelist.Columns.Add("OpenBalance")

            mMultistepStatus.lblDataType.Visible = True
            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.CurrentRecordNumber.Visible = True
            mMultistepStatus.lblOF.Visible = True
            mMultistepStatus.btnCancel.Visible = True

            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = 0
            mMultistepStatus.MyProgressBar.Maximum = dtOpeninvoicelist.Rows.Count.ToString
            mMultistepStatus.lblMaximumRecord.Text = dtOpeninvoicelist.Rows.Count.ToString
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1

            mMultistepStatus.lblDataType.Text = "Looking up Invoices to credit..."
            mMultistepStatus.Refresh()

            Dim iRecordNumber As Int16 = 0
            For Each r As DataRow In dtOpeninvoicelist.Rows
                UpdateInvoice_Row_with_QB_data(r, strARAccountListId, strCustomerListid)
                ' The <> test relies on each lookup resetting ErrorMsg to an empty string.
                If r("ErrorMsg") <> "" Then
                    isValidInvoicelist = True
                End If
                ' ApplyAmount text is added to the Decimal through implicit conversion, so rows of
                ' 25.50 and 74.50 give 100.00; non-numeric text throws and ends in the general
                ' Catch with False.
                decTotalInvoiceBalance = decTotalInvoiceBalance + r("ApplyAmount")
                iRecordNumber = iRecordNumber + 1
                mMultistepStatus.MyProgressBar.Step = 1
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = iRecordNumber
                mMultistepStatus.Refresh()
            Next

            ' A value of -1 in both ByRef totals means no expected total is known, so only the row
            ' errors decide the result.
            If decExpectedtotal = -1 And decInvoicesCreditAmount = -1 Then
                decInvoicesCreditAmount = decTotalInvoiceBalance
                If isValidInvoicelist Then
                    Return False
                Else
                    Return True
                End If
            Else
                decInvoicesCreditAmount = decTotalInvoiceBalance
                ' A mismatch, for example an expected 100.00 against rows summing to 99.50, shows
                ' a warning dialog and returns False; decInvoicesCreditAmount still holds the
                ' computed sum.
                If decExpectedtotal <> decTotalInvoiceBalance Then
                    Dim myError As New ErrorMessage
                    myError.imgErrortype.Image = My.Resources.imgWarning
                    myError.lblHeader.Text = "Trouble in paradise." & vbCrLf &
                        " The open balance on that credit memo is: " & decExpectedtotal.ToString & " but we calculated the total you are asking to apply is : " & decTotalInvoiceBalance.ToString
                    myError.txtErrorMessage.Text = " Continuing to process..."
                    myError.ShowDialog()
                    myError.Dispose()
                    Return False
                Else
                    decInvoicesCreditAmount = decTotalInvoiceBalance
                    If isValidInvoicelist Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End If
        Catch ex As ApplicationException
            ' An ApplicationException is shown to the user together with any inner message, while
            ' other exceptions are only logged; both paths return False.
            Dim myError As New ErrorMessage
            myError.txtErrorMessage.Text = ex.Message.ToString & vbCrLf & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, "")
            myError.ShowDialog()
            myError.Dispose()
            Return False
        Catch ex As Exception
            writeOutToLog(ex)
            Return False
        End Try

    End Function

End Class
