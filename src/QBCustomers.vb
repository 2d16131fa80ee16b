#Region "Imports"

Imports System.Data.SqlClient
Imports System.DateTime
Imports QBFC13Lib
Imports Intuit.Ipp.Data
Imports VistaDB.Provider

#End Region

''' <summary>
''' Mirrors QuickBooks customers into the tblCustomers and tblCustomerShipto tables of the VistaDB
''' warehouse, and also looks up, fetches and adds single customers through QBFC.
''' UpdateListofCustomers pages through a customer query and hands each page to
''' ParseChartOfCustomersQueryRq. That method drives the shared status form and calls
''' UpdateCustomerRecord for every row over one connection, which in turn calls
''' UpdateCustomerShipto. Cancellation travels from the status form into IsCanceled and back out to
''' the paging loop.
''' </summary>
Public Class QBCustomers
    Implements IDisposable

#Region "Global Variables"
    ''' <summary>
    ''' Guard flag for Dispose(disposing). Once it is True, later Dispose calls change nothing.
    ''' </summary>
    Private disposedValue As Boolean
    Private mQBSession As QBSessionManager ' carry pointer to quickbooks session
    ''' <summary>
    ''' Source of request sets, of the live QBFC connection used by every query here, and of the
    ''' country passed to CheckQBResponseForErrors.
    ''' </summary>
    Private mQBFunctions As QBFunctions
    ''' <summary>
    ''' Custom-field parser built in the constructor. It shares mMultistepStatus with this class, so
    ''' both report to the same status window.
    ''' </summary>
    Private mQBCustom As QBCustomFields
    Private WithEvents dsReadOnlyData As DataSet
    ''' <summary>
    ''' Set to True only by ParseChartOfCustomersQueryRq when the status form reports a cancel, and
    ''' read by UpdateListofCustomers after each page. Nothing in this class sets it back to False,
    ''' so a reused instance needs setIsCanceled(False) before the next extraction.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Status form that shows progress during extraction and is polled for the user's cancel
    ''' request.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus
    ''' <summary>
    ''' Page size for the customer query, taken from settings when the instance is created. It is
    ''' public, so a caller can change it before calling UpdateListofCustomers. It also feeds the
    ''' progress total calculated there.
    ''' </summary>
    Public iterationNumber As Integer = My.Settings.IterationCount

#End Region

#Region "Dispose Routines"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call passes this check; disposedValue is then set so repeated calls are
        ' no-ops.
        If Not disposedValue Then

        End If
        disposedValue = True
    End Sub

    ''' <summary>
    ''' Standard public entry of the dispose pattern: it runs Dispose(True) and then tells the
    ''' garbage collector that no finalizer call is needed.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Business logic"

    ''' <summary>
    ''' Lets a caller clear or force the cancel flag that the paging loop in UpdateListofCustomers
    ''' checks after every page.
    ''' </summary>
    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub

    ''' <summary>
    ''' Returns the cancel flag, which ParseChartOfCustomersQueryRq sets from the status form.
    ''' </summary>
    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function

    ''' <summary>
    ''' Both arguments are ByRef but are only read. The connection is copied once into mQBSession,
    ''' while the query methods below read mQBFunctions.QBConnection again on every call.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        ' set mQBSession to the quickbooks sessoin we extracted from form
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mQBCustom = New QBCustomFields(mQBFunctions, lMultistepStatus)
        mMultistepStatus = lMultistepStatus
    End Sub


    ''' <summary>
    ''' Reads every customer modified since strModifiedFromdatetime, one page of iterationNumber
    ''' rows at a time, and writes each page to the warehouse before asking for the next. The date
    ''' string goes through Parse, which is DateTime.Parse because System.DateTime is imported, so
    ''' it follows the current culture. Any failure is logged to both logs and rethrown to the
    ''' caller.
    ''' </summary>
    Public Sub UpdateListofCustomers(Optional ByVal strModifiedFromdatetime As String = "")

        ' this routine reads from the quickbooks company file and adds all of products
         Try

            ' The request set is built once and then mutated for each continuation page, so the
            ' same reqSet object is sent again on every DoRequests call in the loop.
            Dim reqSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13)
            ' The query below also asks for owner ID "0" in OwnerIDList, which is what makes QBFC
            ' return the DataExtRetList that UpdateCustomerRecord passes to mQBCustom.
            Dim customerRequest As ICustomerQuery = reqSet.AppendCustomerQueryRq()

            'Add request to the request set. 
            'Request is an ICustomerQuery that returns properties for all customers 
            customerRequest.OwnerIDList.Add("0")
            ' With a date, only customers modified on or after it are returned, which gives an
            ' incremental refresh; without one, every customer is returned.
            If strModifiedFromdatetime <> "" Then
                customerRequest.ORCustomerListQuery.CustomerListFilter.FromModifiedDate.SetValue(Parse(strModifiedFromdatetime))
            Else
                ' An empty argument falls back to a fixed early date so the filter still admits
                ' every customer. "1/1/1971" parses the same way whether the culture reads month
                ' or day first.
                customerRequest.ORCustomerListQuery.CustomerListFilter.FromModifiedDate.SetValue(Parse("1/1/1971"), True)
            End If
            ' The query starts a new iterator, and MaxReturned caps each page. For example, with
            ' iterationNumber 100 and 250 customers, QuickBooks returns 100, then 100, then 50.
            customerRequest.iterator.SetValue(ENiterator.itStart)
            customerRequest.ORCustomerListQuery.CustomerListFilter.MaxReturned.SetValue(iterationNumber)

            'response and responselist object created and filled with the response from the sessionmanager create a list of results(responses) using the iterator. 
            Dim lResponseList As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(reqSet)


            ' iteratorCnt counts the rows already handed to the parser and serves as the progress
            ' offset of the next page. maxCnt is the expected total, calculated once from the
            ' first page.
            Dim iteratorCnt, maxCnt As Integer

            iteratorCnt = 0
            maxCnt = 0
            Do
                'get the response at index 0 

                Dim resp As IResponse = Nothing
                ' CheckQBResponseForErrors returns False on a problem and fills resp, which the
                ' status checks below rely on. Code 1 ends the extraction quietly as "NO DATA!".
                ' Code 0 falls through to the iterator check. Any other code becomes an exception
                ' with the QuickBooks status text.
                If QBFunctions.CheckQBResponseForErrors(lResponseList, mQBFunctions.MyQuickBooksCountry, resp) = False Then
                    Dim code As Integer = resp.StatusCode
                    Dim MyStatusMessage As String = resp.StatusMessage
                    Dim StatusSeverity As String = resp.StatusSeverity

                    ' Marks the step complete on the status form and leaves without touching the
                    ' warehouse.
                    If code = 1 Then
                        writeOutToLog("QBCustomers: No Data to Extract!")
                        mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                        Exit Sub
                    Else
                        ' A zero code here is not an error, so control drops to the iterator check
                        ' at the end of the loop body.
                        If code = 0 Then
                        Else
                            Throw New Exception("Err in UpdateListofCustomers: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                                        "StatusCode: " & code & vbCrLf & vbCrLf & "StatusMessage: " & _
                                        MyStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & StatusSeverity)
                        End If
                    End If
                Else
                    Try
                        ' Only the first response's status is checked, because the request set
                        ' holds a single customer query.
                        If lResponseList.ResponseList.GetAt(0).StatusCode = 0 Then
                            Dim icl As ICustomerRetList = CType(resp.Detail, ICustomerRetList)
                            ' The total is fixed on the first page only. A short first page is the
                            ' whole result: 40 rows below a page size of 100 gives maxCnt 40. A
                            ' full page adds the rows still waiting: 100 returned plus 150
                            ' remaining gives 250.
                            If maxCnt = 0 Then
                                If icl.Count < iterationNumber Then
                                    maxCnt = icl.Count
                                Else
                                    maxCnt = resp.iteratorRemainingCount + iterationNumber
                                End If
                            End If
                            ' Each page gets the running offset and the fixed total, so the
                            ' progress bar carries on across pages instead of restarting.
                            ParseChartOfCustomersQueryRq(icl, iteratorCnt, maxCnt, True)
                            ' Advancing after the parse means the next page's first row is
                            ' numbered right after this page's last. After pages of 100 and 100,
                            ' iteratorCnt is 200.
                            iteratorCnt += icl.Count
                            ' A cancel seen inside the parser stops paging here; rows already
                            ' written for earlier pages stay in the warehouse.
                            If getIsCanceled() Then
                                Exit Sub
                            End If
                        Else
                            ' no data found
                        End If
                    Catch ex As Exception
                        ' Logs the parse failure and rethrows, so the outer handler logs it a
                        ' second time and passes it on to the caller.
                        writeOutToLog(ex)
                        Throw
                    End Try
                End If

                ' wash, rinse, repeat until we've read all the records
                If resp.iteratorRemainingCount > 0 Then
                    ' A continuation must carry the iterator ID from the previous response
                    ' together with itContinue. When the remaining count reaches 0, the loop ends
                    ' after the page just processed.
                    customerRequest.iteratorID.SetValue(resp.iteratorID)
                    customerRequest.iterator.SetValue(ENiterator.itContinue)

                    lResponseList = mQBFunctions.QBConnection.DoRequests(reqSet)
                Else
                    Exit Do
                End If

            Loop

        Catch ex As Exception
            ' Every failure in the extraction ends here. It is written to the program's own log
            ' and to the application event log, then rethrown unchanged.
            writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Writes one page of customers through UpdateCustomerRecord and keeps the status form in step.
    ''' maxCnt is ByVal, so the decrement below does not affect the caller's total. IsAcctActive
    ''' does not change how the rows are written.
    ''' </summary>
    Private Sub ParseChartOfCustomersQueryRq(ByVal objCustomerList As ICustomerRetList, ByVal iteratorCnt As Integer, _
                                ByVal maxCnt As Integer, ByVal IsAcctActive As Boolean)

        Dim TempProgress As New frmStatus
        ' One connection is opened per page and shared by every UpdateCustomerRecord call in it,
        ' then closed in the Finally block.
        Dim cn As New VistaDBConnection(My.Settings.dsInformationWarehouse)

        ' The record label shows a zero-based index, so the maximum is lowered by one to match. A
        ' total of 250 becomes 249, and the last row of the last page shows 150 + 99 = 249.
        If maxCnt > 0 Then
            maxCnt = maxCnt - 1
        End If

        Try
            cn.Open()

            ' The bar starts at the page's offset rather than zero, so a second page of 100 begins
            ' at 100 on a scale ending at 249.
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = iteratorCnt
            mMultistepStatus.MyProgressBar.Maximum = maxCnt
            mMultistepStatus.lblMaximumRecord.Text = maxCnt
            mMultistepStatus.MyProgressBar.Value = iteratorCnt
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting Customers List..."
            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.lblOF.Visible = True
            mMultistepStatus.CurrentRecordNumber.Visible = True
            mMultistepStatus.Refresh()

            ' Rows are handled in the order QuickBooks returned them; an empty page skips the loop
            ' and only resets the form.
            For i As Integer = 0 To objCustomerList.Count - 1
                Dim obj As ICustomerRet
                obj = objCustomerList.GetAt(i)

                ' A Nothing entry is skipped, but the bar still steps, so the count stays aligned
                ' with the positions in the page.
                If Not obj Is Nothing Then
                    UpdateCustomerRecord(obj, cn)
                End If
                mMultistepStatus.MyProgressBar.PerformStep()
                ' Shows iteratorCnt plus the index in the page. For example, the fifth row of the
                ' third page of 100 shows 204.
                mMultistepStatus.CurrentRecordNumber.Text = i + iteratorCnt
                mMultistepStatus.Refresh()
                ' Pumps the UI message queue so the form repaints and a click on its cancel
                ' control is registered before the next row.
                Application.DoEvents()
                ' Cancel is checked after each row and copied into IsCanceled so
                ' UpdateListofCustomers can stop paging. The Finally block still closes the
                ' connection.
                If mMultistepStatus.getIsCanceled = True Then
                    setIsCanceled(True)
                    Exit Sub
                End If
                obj = Nothing
            Next
            ' The connection is closed here and again in Finally; the second Close also covers the
            ' early exit on cancel and every exception path.
            cn.Close()
            Exit Sub
        Catch ae As ApplicationException
            writeOutToLog(ae, True)
            Throw
        Catch ex As Exception
            writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)
            Throw
        Finally
            ' Runs on every exit path, including normal completion, cancel and exceptions.
            TempProgress.Close()
            TempProgress.Dispose()
            cn.Close()
        End Try


    End Sub
    ''' <summary>
    ''' Replaces one customer's row in tblCustomers by deleting any row with the same ListID and
    ''' active file GUID, then inserting a row built from the fields QuickBooks returned. Custom
    ''' fields go to mQBCustom, and ship-to addresses go to UpdateCustomerShipto after a successful
    ''' insert. The caller owns the open connection cn.
    ''' </summary>
    Public Sub UpdateCustomerRecord(ByVal objCustomerRet As ICustomerRet, ByVal cn As VistaDBConnection)

        Dim sqlInsertFields, sqlInsertValues As String

        Dim strDateTime As String
        strDateTime = Now.ToString
        sqlInsertFields = ""
        sqlInsertValues = ""

        Dim cmd As New VistaDBCommand
        Dim strGuid As String

        Try
            cmd.Connection = cn
            ' Rows are scoped by the GUID that getActiveGuid returns, so the same ListID can exist
            ' once per active file. The If(strGuid, "") in the next parameter stores a Nothing
            ' GUID as an empty string.
            strGuid = getActiveGuid()
            ' These two parameters stay on cmd and are used again by the insert, so they must be
            ' added before both statements.
            cmd.Parameters.AddWithValue("@CustomerListId", objCustomerRet.ListID.GetValue.ToString)
            cmd.Parameters.AddWithValue("@ActiveFileGUID", If(strGuid, ""))
            '***************************************************************
            'TO SPEED PROCESSING, WE DELETE THE RECORD IN QUESTION FIRST
            '***************************************************************
            cmd.CommandText = "Delete from tblCustomers where [CustomerListId] = @CustomerListId and ActiveFileGUID = @ActiveFileGUID"
            ' Deleting first lets the same customer be extracted again without a key clash: a
            ' second run over an unchanged customer leaves exactly one row.
            cmd.ExecuteNonQuery()

            ' Added only after the delete, because the delete does not reference it; both
            ' parameters above are still in the collection for the insert.
            cmd.Parameters.AddWithValue("@EditSequence", objCustomerRet.EditSequence.GetValue.ToString)

            ' The insert is built in two halves that must stay in lockstep: every column appended
            ' to sqlInsertFields needs exactly one matching fAppendString call on sqlInsertValues,
            ' in the same order.
            sqlInsertFields = "Insert into tblCustomers ([CustomerListId],[ActiveFileGUID],[EditSequence],[IsActive]"
            ' The first four values are fixed. IsActive goes in as the text of its Boolean value,
            ' straight after the three parameters.
            sqlInsertValues = ") values (@CustomerListId,@ActiveFileGUID,@EditSequence," & _
            objCustomerRet.IsActive.GetValue.ToString

            ' Every optional block follows one pattern. A field is added only when QuickBooks
            ' returned it; a missing field leaves its column out, so it takes the table's default.
            If objCustomerRet.Name IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[CustomerName]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.Name.GetValue.ToString))
            End If
            If objCustomerRet.FullName IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[CustomerFullName]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.FullName.GetValue.ToString))
            End If
            ' Timestamps are added as their ToString text without going through ic, unlike the
            ' text fields.
            If objCustomerRet.TimeCreated IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[TimeCreated]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.TimeCreated.GetValue.ToString)
            End If
            If objCustomerRet.TimeModified IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[TimeModified]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.TimeModified.GetValue.ToString)
            End If
            ' A reference may come back with only ListID or only FullName, so each half is checked
            ' on its own and maps to its own column.
            If objCustomerRet.ClassRef IsNot Nothing Then

                If objCustomerRet.ClassRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ClassListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.ClassRef.ListID.GetValue.ToString)
                End If
                If objCustomerRet.ClassRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ClassName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ClassRef.FullName.GetValue.ToString))

                End If
            End If
            ' The parent reference links a sub-customer or job to the customer above it; its ID
            ' and name map to ParentListId and ParentName.
            If objCustomerRet.ParentRef IsNot Nothing Then
                If objCustomerRet.ParentRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ParentListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.ParentRef.ListID.GetValue.ToString)
                End If
                If objCustomerRet.ParentRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ParentName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ParentRef.FullName.GetValue.ToString))
                End If
            End If
            ' Sublevel is numeric in QuickBooks but is passed through ic like the text fields.
            If objCustomerRet.Sublevel IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Sublevel]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.Sublevel.GetValue.ToString))
            End If
            If objCustomerRet.CompanyName IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[CompanyName]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.CompanyName.GetValue.ToString))
            End If
            If objCustomerRet.Salutation IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Salutation]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.Salutation.GetValue.ToString))
            End If
            If objCustomerRet.FirstName IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[FirstName]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.FirstName.GetValue.ToString))
            End If
            If objCustomerRet.MiddleName IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[MiddleName]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.MiddleName.GetValue.ToString))
            End If
            If objCustomerRet.LastName IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[LastName]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.LastName.GetValue.ToString))
            End If
            If objCustomerRet.JobTitle IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[JobTitle]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.JobTitle.GetValue.ToString))
            End If
            ' Structured bill address: up to five address lines plus city, state, postal code,
            ' country and note, each checked separately because any of them can be absent.
            If objCustomerRet.BillAddress IsNot Nothing Then
                If objCustomerRet.BillAddress.Addr1 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddr1]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.Addr1.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.Addr2 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddr2]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.Addr2.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.Addr3 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddr3]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.Addr3.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.Addr4 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddr4]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.Addr4.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.Addr5 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddr5]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.Addr5.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.City IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillCity]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.City.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.State IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillState]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.State.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.PostalCode IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillPostalCode]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.PostalCode.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.Country IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillCountry]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.Country.GetValue.ToString))
                End If
                If objCustomerRet.BillAddress.Note IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillNote]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddress.Note.GetValue.ToString))
                End If

            End If
            ' The address block is QuickBooks' formatted form of the same address and is stored in
            ' separate BillAddrBlock columns next to the structured fields.
            If objCustomerRet.BillAddressBlock IsNot Nothing Then
                If objCustomerRet.BillAddressBlock.Addr1 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddrBlock1]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddressBlock.Addr1.GetValue.ToString))
                End If
                If objCustomerRet.BillAddressBlock.Addr2 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddrBlock2]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddressBlock.Addr2.GetValue.ToString))
                End If
                If objCustomerRet.BillAddressBlock.Addr3 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddrBlock3]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddressBlock.Addr3.GetValue.ToString))
                End If
                If objCustomerRet.BillAddressBlock.Addr4 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddrBlock4]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddressBlock.Addr4.GetValue.ToString))
                End If
                If objCustomerRet.BillAddressBlock.Addr5 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[BillAddrBlock5]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.BillAddressBlock.Addr5.GetValue.ToString))
                End If
            End If
            ' Shipping address, mapped the same way as the bill address but to the Ship columns.
            If objCustomerRet.ShipAddress IsNot Nothing Then
                If objCustomerRet.ShipAddress.Addr1 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr1]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.Addr1.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.Addr2 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr2]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.Addr2.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.Addr3 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr3]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.Addr3.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.Addr4 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr4]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.Addr4.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.Addr5 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr5]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.Addr5.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.City IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipCity]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.City.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.State IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipState]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.State.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.PostalCode IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipPostalCode]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.PostalCode.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.Country IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipCountry]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.Country.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddress.Note IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipNote]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddress.Note.GetValue.ToString))
                End If
            End If
            ' Formatted ship address block, stored alongside the structured ship address.
            If objCustomerRet.ShipAddressBlock IsNot Nothing Then
                If objCustomerRet.ShipAddressBlock.Addr1 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddrBlock1]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddressBlock.Addr1.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddressBlock.Addr2 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddrBlock2]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddressBlock.Addr2.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddressBlock.Addr3 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddrBlock3]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddressBlock.Addr3.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddressBlock.Addr4 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddrBlock4]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddressBlock.Addr4.GetValue.ToString))
                End If
                If objCustomerRet.ShipAddressBlock.Addr5 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddrBlock5]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ShipAddressBlock.Addr5.GetValue.ToString))
                End If
            End If
            ' The text is cut to its first 21 characters after ic is applied. A 25-character phone
            ' string keeps characters 1 to 21; shorter values pass unchanged. AltPhone and Fax
            ' below follow the same rule.
            If objCustomerRet.Phone IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Phone]" 'Maximum 21 characters.
                sqlInsertValues = fAppendString(sqlInsertValues, Mid(ic(objCustomerRet.Phone.GetValue.ToString), 1, 21))
            End If
            If objCustomerRet.AltPhone IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[AltPhone]"
                sqlInsertValues = fAppendString(sqlInsertValues, Mid(ic(objCustomerRet.AltPhone.GetValue.ToString), 1, 21))
            End If
            If objCustomerRet.Fax IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Fax]"
                sqlInsertValues = fAppendString(sqlInsertValues, Mid(ic(objCustomerRet.Fax.GetValue.ToString), 1, 21))
            End If
            If objCustomerRet.Contact IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Contact]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.Contact.GetValue.ToString))
            End If
            If objCustomerRet.AltContact IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[AltContact]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.AltContact.GetValue.ToString))
            End If
            If objCustomerRet.Email IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Email]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.Email.GetValue.ToString))
            End If

            ' Customer type, terms, sales rep, tax code, tax item, payment method and job type
            ' references all store their ListID and FullName in paired columns.
            If objCustomerRet.CustomerTypeRef IsNot Nothing Then
                If objCustomerRet.CustomerTypeRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[CustomerTypeListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.CustomerTypeRef.ListID.GetValue.ToString))
                End If
                If objCustomerRet.CustomerTypeRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[CustomerTypeName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.CustomerTypeRef.FullName.GetValue.ToString))
                End If
            End If

            If objCustomerRet.TermsRef IsNot Nothing Then
                If objCustomerRet.TermsRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[TermsListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.TermsRef.ListID.GetValue.ToString))
                End If
                If objCustomerRet.TermsRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[TermsName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.TermsRef.FullName.GetValue.ToString))
                End If
            End If
            If objCustomerRet.SalesRepRef IsNot Nothing Then
                If objCustomerRet.SalesRepRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[SalesRepListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.SalesRepRef.ListID.GetValue.ToString))
                End If
                If objCustomerRet.SalesRepRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[SalesRepName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.SalesRepRef.FullName.GetValue.ToString))
                End If
            End If
            ' Balance and TotalBalance are numeric and are added as their ToString text without
            ' ic.
            If objCustomerRet.Balance IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Balance]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.Balance.GetValue.ToString)
            End If
            If objCustomerRet.TotalBalance IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[TotalBalance]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.TotalBalance.GetValue.ToString)
            End If
            If objCustomerRet.SalesTaxCodeRef IsNot Nothing Then
                If objCustomerRet.SalesTaxCodeRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[SalesTaxCodeListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.SalesTaxCodeRef.ListID.GetValue.ToString))
                End If
                If objCustomerRet.SalesTaxCodeRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[SalesTaxCodeName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.SalesTaxCodeRef.FullName.GetValue.ToString))
                End If
            End If
            If objCustomerRet.ItemSalesTaxRef IsNot Nothing Then
                If objCustomerRet.ItemSalesTaxRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ItemSalesTaxListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ItemSalesTaxRef.ListID.GetValue.ToString))
                End If
                If objCustomerRet.ItemSalesTaxRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ItemSalesTaxName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ItemSalesTaxRef.FullName.GetValue.ToString))
                End If
            End If
            If objCustomerRet.ResaleNumber IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[ResaleNumber]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.ResaleNumber.GetValue.ToString))
            End If
            If objCustomerRet.AccountNumber IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[AccountNumber]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.AccountNumber.GetValue.ToString))
            End If
            ' Credit limit is numeric and goes in as its ToString text, like the balances.
            If objCustomerRet.CreditLimit IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[CreditLimit]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.CreditLimit.GetValue.ToString)
            End If
            If objCustomerRet.PreferredPaymentMethodRef IsNot Nothing Then
                If objCustomerRet.PreferredPaymentMethodRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[PrefPaymentListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.PreferredPaymentMethodRef.ListID.GetValue.ToString))
                End If
                If objCustomerRet.PreferredPaymentMethodRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[PrefPaymentName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.PreferredPaymentMethodRef.FullName.GetValue.ToString))
                End If
            End If
            ' Card fields are read only when the card block exists. The expiration month and year
            ' are numeric and skip ic, while the text fields use it.
            If objCustomerRet.CreditCardInfo IsNot Nothing Then
                If objCustomerRet.CreditCardInfo.CreditCardNumber IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[CreditCardNumber]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.CreditCardInfo.CreditCardNumber.GetValue.ToString))
                End If
                If objCustomerRet.CreditCardInfo.ExpirationMonth IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ExpirationMonth]"
                    sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.CreditCardInfo.ExpirationMonth.GetValue.ToString)
                End If
                If objCustomerRet.CreditCardInfo.ExpirationYear IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ExpirationYear]"
                    sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.CreditCardInfo.ExpirationYear.GetValue.ToString)
                End If
                If objCustomerRet.CreditCardInfo.NameOnCard IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[NameOnCard]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.CreditCardInfo.NameOnCard.GetValue.ToString))
                End If
                If objCustomerRet.CreditCardInfo.CreditCardAddress IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[CreditCardAddress]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.CreditCardInfo.CreditCardAddress.GetValue.ToString))
                End If
                If objCustomerRet.CreditCardInfo.CreditCardPostalCode IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[CreditCardPostalCode]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.CreditCardInfo.CreditCardPostalCode.GetValue.ToString))
                End If
            End If
            ' Job status is stored as the ToString text of the value QuickBooks returns, passed
            ' through ic.
            If objCustomerRet.JobStatus IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[JobStatus]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.JobStatus.GetValue.ToString))
            End If
            ' Job dates are added as their ToString text, like the timestamps above.
            If objCustomerRet.JobStartDate IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[JobStartDate]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.JobStartDate.GetValue.ToString)
            End If
            If objCustomerRet.JobProjectedEndDate IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[JobProjectedEndDate]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.JobProjectedEndDate.GetValue.ToString)
            End If
            If objCustomerRet.JobEndDate IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[JobEndDate]"
                sqlInsertValues = fAppendString(sqlInsertValues, objCustomerRet.JobEndDate.GetValue.ToString)
            End If
            If objCustomerRet.JobDesc IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[JobDesc]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.JobDesc.GetValue.ToString))
            End If
            If objCustomerRet.JobTypeRef IsNot Nothing Then
                If objCustomerRet.JobTypeRef.ListID IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[JobTypeListId]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.JobTypeRef.ListID.GetValue.ToString))
                End If
                If objCustomerRet.JobTypeRef.FullName IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[JobTypeName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.JobTypeRef.FullName.GetValue.ToString))
                End If
            End If
            If objCustomerRet.Notes IsNot Nothing Then
                sqlInsertFields = sqlInsertFields & ",[Notes]"
                sqlInsertValues = fAppendString(sqlInsertValues, ic(objCustomerRet.Notes.GetValue.ToString))
            End If

            'Customer Custom Field
            Dim obj As IDataExtRet
            ' Custom fields are handed to mQBCustom keyed by this customer's ListID and the
            ' "Customer" type before the insert runs, so they are written even if the insert below
            ' fails. Entries without an OwnerID are skipped.
            If objCustomerRet.DataExtRetList IsNot Nothing Then

                ' get the customfield list and see if we have a corresponding field to stuff it into.
                Dim maxIndex As Integer = objCustomerRet.DataExtRetList.Count - 1
                For c As Integer = 0 To maxIndex
                    obj = objCustomerRet.DataExtRetList.GetAt(c)
                    If (obj.OwnerID) IsNot Nothing Then
                        mQBCustom.ParseCustomField(obj, objCustomerRet.ListID.GetValue.ToString, "Customer")
                    End If
                Next
            End If


            ' Joins the column list, the ") values (" half and a closing parenthesis. For example,
            ' "Insert into tblCustomers ([CustomerListId],...,[CustomerName]" followed by ")
            ' values (@CustomerListId,...," and the name value, then ")".
            sqlInsertFields = sqlInsertFields & sqlInsertValues & ")"

            ' The inner Try separates database errors from the insert from other failures, so they
            ' can be turned into specific ApplicationExceptions.
            Try
                cmd.CommandText = sqlInsertFields
                cmd.ExecuteNonQuery()
                'now that we have a new customer id, we can update customer shiopto(ship to)                

                If objCustomerRet.ShipToAddressList IsNot Nothing Then
                    ' Ship-to rows are rewritten only after the customer row exists.
                    ' UpdateCustomerShipto opens its own connection rather than using cn.
                    UpdateCustomerShipto(strGuid, objCustomerRet.ShipToAddressList, objCustomerRet.ListID.GetValue.ToString, objCustomerRet.FullName.GetValue.ToString)
                End If


            Catch sq As VistaDB.Diagnostic.VistaDBException
                ' VistaDB error 250 is treated as a duplicate customer. The user is shown a
                ' message box, and an ApplicationException stops the whole extraction through the
                ' handlers in ParseChartOfCustomersQueryRq and UpdateListofCustomers.
                If sq.ErrorId = 250 Then
                    MsgBox("Err in UpdateCustomerRecord: Duplicate Customer detected. This indicates you probably are using more than " & _
                            "a single quickbooks file.  To continue, delete ALL of your account mappings and then refresh again")
                    writeOutToLog(sq, False, "Duplicate Customer detected.")
                    Throw New ApplicationException("Duplicate Customer detected")
                Else
                    ' Any other database error is logged together with the full insert text and
                    ' wrapped with its VistaDB error ID and message.
                    writeOutToLog(sq, False, sqlInsertFields)
                    Throw New ApplicationException("Err in UpdateCustomerRecord: SQL error # " & sq.ErrorId & " Message " & sq.LevelMessage, sq)
                End If

            End Try

        Catch ap As ApplicationException
            ' ApplicationExceptions from the inner handler pass through unchanged, so they are not
            ' wrapped a second time by the handler below.
            Throw
        Catch ex As Exception
            ' Any other failure, such as a GetValue on a missing element, is logged and wrapped in
            ' an ApplicationException saying the customer list may be out of sync.
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateCustomerRecord: The update Customer program failed so the Customer List may be out of sync!" & vbcrlf & ex.Message & vbcrlf & ex.StackTrace, ex)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Walks each contact in clist and reads its ListID, timestamps, edit sequence, name parts, job
    ''' title and each additional contact's name and value into local variables. A Nothing list
    ''' skips everything.
    ''' </summary>
    Public Sub updatecontacts(ByVal clist As IContactsRetList)

        If clist IsNot Nothing Then
            For i As Integer = 0 To clist.ContactsRetList.Count - 1
                Dim obj As IContactsRet
                obj = clist.GetAt(i)
                Dim ID, Guid, StrGlobaltimecreated, strglobaltimemodified, StrEditSequence, strContact As String
                ID = obj.ListID.GetValue
                StrGlobaltimecreated = obj.TimeCreated.GetValue
                strglobaltimemodified = obj.TimeModified.GetValue
                StrEditSequence = obj.EditSequence.GetValue
                If obj.Contact IsNot Nothing Then
                    strContact = obj.Contact.GetValue
                End If
                Dim strSalutation As String
                If obj.Salutation IsNot Nothing Then
                    strSalutation = obj.Salutation.GetValue
                End If
                Dim StrFirstname As String
                StrFirstname = obj.FirstName.GetValue
                Dim StrMiddlename As String
                If obj.MiddleName IsNot Nothing Then
                    StrMiddlename = obj.MiddleName.GetValue
                End If

                Dim strLastname As String
                If obj.LastName IsNot Nothing Then
                    strLastname = obj.LastName.GetValue
                End If

                Dim strTitle As String
                If obj.JobTitle IsNot Nothing Then
                    strTitle = obj.JobTitle.GetValue
                End If
                ' Each additional contact reference carries a name and value pair, read here per
                ' entry.
                If obj.AdditionalContactRefList IsNot Nothing Then
                    For j As Integer = 0 To obj.AdditionalContactRefList.Count - 1

                        Dim objadditionalcontactRef As IQBBaseRef
                        objadditionalcontactRef = obj.AdditionalContactRefList.GetAt(j)
                        Dim strcontactname As String = objadditionalcontactRef.ContactName.GetValue
                        Dim strContactvalue As String = objadditionalcontactRef.ContactValue.GetValue

                    Next
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Replaces every ship-to address stored for one customer in tblCustomerShipto: all existing
    ''' rows for the ListID and GUID are deleted, then one row is inserted per address in
    ''' objShiptoList. strCustomerfullname is copied into each row. Any failure is logged and
    ''' wrapped in an ApplicationException.
    ''' </summary>
    Public Sub UpdateCustomerShipto(ByVal strGUID As String, ByVal objShiptoList As IShipToAddressList, ByVal strCustomerListid As String, ByVal StrCustomerfullname As String)
        ' Uses its own connection, opened here and closed in Finally, independent of the
        ' connection of the calling UpdateCustomerRecord.
        Dim cn As New VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim cmd As New VistaDBCommand
        Dim sqlInsertFields, sqlInsertValues, strDateTime As String

        strDateTime = Now.ToString
        sqlInsertFields = ""
        sqlInsertValues = ""


        Try
            cn.Open()
            cmd.Connection = cn
            ' A Nothing ListID or GUID is stored as an empty string, matching how
            ' UpdateCustomerRecord handles the GUID.
            cmd.Parameters.AddWithValue("@CustomerListId", If(strCustomerListid, ""))
            cmd.Parameters.AddWithValue("@ActiveFileGUID", If(strGUID, ""))

            'Remove customer shipto

            cmd.CommandText = "Delete from tblCustomerShipto where [CustomerListId] = @CustomerListId and ActiveFileGUID = @ActiveFileGUID"
            ' A full replace: after this delete, only the addresses in the current list remain. An
            ' empty list leaves the customer with no ship-to rows.
            cmd.ExecuteNonQuery()

            ' The two parameters set above are shared by every insert in the loop; only
            ' CommandText changes per address.
            For i As Integer = 0 To objShiptoList.Count - 1
                Dim obj As IShipToAddress
                obj = objShiptoList.GetAt(i)
                ' Both halves are rebuilt from scratch for every address, so columns from one
                ' address never carry over to the next.
                sqlInsertFields = "insert into tblCustomerShipto  ([ActiveFileGUID],[CustomerListId],[CustomerFullName]"
                ' The customer's full name is written into the SQL text as a quoted literal after
                ' passing through ic, not as a parameter.
                sqlInsertValues = ") values (@ActiveFileGUID,@CustomerListId,'" & ic(StrCustomerfullname) & "'"

                If obj.Name IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShiptoName]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Name.GetValue.ToString))
                End If
                If obj.DefaultShipTo IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[DefaultShipto]"
                    Dim strdefaultshipto As String
                    ' QuickBooks' Boolean is stored as "Y" or "N". For example, a value of True
                    ' gives "Y".
                    If CBool(obj.DefaultShipTo.GetValue.ToString) Then
                        strdefaultshipto = "Y"
                    Else
                        strdefaultshipto = "N"
                    End If
                    sqlInsertValues = fAppendString(sqlInsertValues, strdefaultshipto)
                End If
                If obj.Addr1 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr1]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Addr1.GetValue.ToString))
                End If
                If obj.Addr2 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr2]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Addr2.GetValue.ToString))
                End If
                If obj.Addr3 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr3]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Addr3.GetValue.ToString))
                End If
                If obj.Addr4 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr4]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Addr4.GetValue.ToString))
                End If
                If obj.Addr5 IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipAddr5]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Addr5.GetValue.ToString))
                End If
                If obj.City IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipCity]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.City.GetValue.ToString))
                End If
                If obj.State IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipState]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.State.GetValue.ToString))
                End If
                If obj.PostalCode IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipPostalCode]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.PostalCode.GetValue.ToString))
                End If
                If obj.Country IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipCountry]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Country.GetValue.ToString))
                End If
                If obj.Note IsNot Nothing Then
                    sqlInsertFields = sqlInsertFields & ",[ShipNote]"
                    sqlInsertValues = fAppendString(sqlInsertValues, ic(obj.Note.GetValue.ToString))
                End If


                ' Closes the values list and joins it to the column list, as in
                ' UpdateCustomerRecord.
                sqlInsertFields = sqlInsertFields & sqlInsertValues & ")"
                cmd.CommandText = sqlInsertFields
                cmd.ExecuteNonQuery()
            Next

        Catch ex As Exception
            ' Any failure stops the loop, so addresses before the failing one stay inserted and
            ' later ones are missing.
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateCustomerRecord: The update Customer program failed so the Customer shipto list may be out of sync!" & vbCrLf & vbCrLf & "You should resync all list items from the menu." & _
            ex.Message & vbCrLf & ex.StackTrace, ex)
        Finally
            ' Closes the connection on success and on failure.
            cn.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Fetches one customer by QuickBooks ListID and returns its ICustomerRet. Every failure path
    ''' returns Nothing, including status code 500, other error codes, an empty or multiple result,
    ''' and any exception.
    ''' </summary>
    Public Function GetCustomerDataByListId(ListIdToReturn As String) As ICustomerRet
        Dim reqSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13)

        Dim resp As IResponse = Nothing
        Dim lICustomerRet As ICustomerRet = Nothing


        Try
            Dim lCustRetList As ICustomerRetList
            Dim lCustQuery As ICustomerQuery
            Dim lResponseList As IMsgSetResponse

            lCustQuery = reqSet.AppendCustomerQueryRq()

            'Set the field with the string and add to request. 
            lCustQuery.ORCustomerListQuery.ListIDList.Add(ListIdToReturn)

            ' Sends a single customer query filtered to the one ListID passed in.
            lResponseList = mQBFunctions.QBConnection.DoRequests(reqSet)
            ' walk through the response list and populate response. 

            If QBFunctions.CheckQBResponseForErrors(lResponseList, mQBFunctions.MyQuickBooksCountry, resp) = False Then
                Dim code As Integer = resp.StatusCode
                Dim MyStatusMessage As String = resp.StatusMessage
                Dim StatusSeverity As String = resp.StatusSeverity


                ' Code 500 returns Nothing at once. Any other error code also ends with Nothing,
                ' because lICustomerRet is still unset at the final Return.
                If code = 500 Then
                    Return Nothing
                Else
                End If
            Else
                lCustRetList = Nothing
                ' The response detail of a customer query is a customer list, even though only one
                ' row is expected.
                lCustRetList = CType(resp.Detail, ICustomerRetList) ' this does a cast from IResponseList to ICustomerRetList
                ' did we get a valid list?  
                If lCustRetList.Count = 1 Then
                    lICustomerRet = lCustRetList.GetAt(0)
                Else
                    ' throw an error
                    If lCustRetList.Count = 0 Then
                        Throw New ApplicationException("Unable to find customer information based on the listid passed.QB File is corrupted")
                    Else
                        Throw New ApplicationException("Too many customer rows returned based on the listid passed. Report this error")
                    End If
                End If
            End If

            Return lICustomerRet

        Catch ex As Exception
            ' Swallows every exception, including the two ApplicationExceptions above, so callers
            ' see only Nothing and must check for it.
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the ListID of the customer whose full name equals strCustomernametofetch, ignoring
    ''' case. It returns "duplicate" when more than one customer matches and "error" when none does
    ''' or QuickBooks reports code 1 or 500. The parameter has no type, so it is an Object and is
    ''' converted with CStr for the comparison.
    ''' </summary>
    Public Function GetCustomerListid(ByVal strCustomernametofetch) As String

        ' lookup the customername and return a string with the quickbooks listid. 
        Dim reqSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13)


        Dim resp As IResponse = Nothing
        Dim lCustRetList As ICustomerRetList = Nothing
        Dim lCustQuery As ICustomerQuery


        ' One customer query whose name filter is set from the argument.
        lCustQuery = reqSet.AppendCustomerQueryRq()

        'Set field values for ListIDList, FullNameList, and FromModifiedDate 
        lCustQuery.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameFilter.Name.SetValue(strCustomernametofetch)
        ' A contains match casts a wide net on purpose. The loop below keeps only exact full-name
        ' matches from the rows returned.
        lCustQuery.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(ENMatchCriterion.mcContains)


        ' This gets the data from quickbooks 

        Dim lResponseList As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(reqSet)

        ' walk through the response list and populate response. 

        If QBFunctions.CheckQBResponseForErrors(lResponseList, mQBFunctions.MyQuickBooksCountry, resp) = False Then
            Dim code As Integer = resp.StatusCode
            Dim MyStatusMessage As String = resp.StatusMessage
            Dim StatusSeverity As String = resp.StatusSeverity

            ' Codes 1 and 500 both become "error". Code 0 falls through to the end of the function
            ' without a Return, which yields Nothing. Any other code throws with the QuickBooks
            ' status text.
            If code = 1 Then
                Return "error"
            ElseIf code = 500 Then
                Return "error"
            Else
                If code = 0 Then
                Else
                    Throw New Exception("Error: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                                "StatusCode: " & code & vbCrLf & vbCrLf & "StatusMessage: " & _
                                MyStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & StatusSeverity)
                End If
            End If
        Else
            Try
                ' Only a customer query response is examined. Any other type reaches the end of
                ' the function and yields Nothing.
                If resp.Type.GetValue = ENResponseType.rtCustomerQueryRs Then
                    lCustRetList = CType(resp.Detail, ICustomerRetList) ' this does a cast from IResponseList to ICustomerRetList

                    ' A Nothing detail throws an ApplicationException, which the catch below turns
                    ' into "error".
                    If lCustRetList Is Nothing Then
                        ' customer does not exist
                        Throw New System.ApplicationException("Customer does not exist")
                    Else
                        ' Scans every returned row for a full name equal to the argument, ignoring
                        ' case. For a search "oak", rows "Oak" and "Oak Hill" come back, but only
                        ' "Oak" matches. A second exact match returns "duplicate" immediately.
                        Dim matchId As String = Nothing
                        For i As Integer = 0 To lCustRetList.Count - 1
                            If lCustRetList.GetAt(i).FullName IsNot Nothing AndAlso String.Equals(lCustRetList.GetAt(i).FullName.GetValue, CStr(strCustomernametofetch), StringComparison.OrdinalIgnoreCase) Then
                                If matchId IsNot Nothing Then
                                    'throw an error
                                    Return "duplicate"
                                End If
                                matchId = lCustRetList.GetAt(i).ListID.GetValue
                            End If
                        Next
                        ' The single exact match wins; if the contains filter returned only
                        ' partial matches, the result is "error".
                        If matchId IsNot Nothing Then
                            Return matchId
                        End If
                        Return "error"
                    End If
                End If

            Catch ae As ApplicationException
                ' ApplicationExceptions from this block mean the customer was not found and become
                ' "error" rather than a failure.
                Return "error"
            Catch ex As Exception
                ' Any other exception is logged and rethrown as an ApplicationException saying the
                ' customer could not be identified.
                writeOutToLog(ex)
                Throw New System.ApplicationException("Unable to identify Customer in this QuickBooks file. Error message is:" & ex.Message.ToString)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Creates a QuickBooks customer from a data row holding bill-to and ship-to fields and returns
    ''' the new ListID, or "error" on any failure, error status or unexpected response. Text is cut
    ''' to the lengths used below before it is set.
    ''' </summary>
    Public Function AddCustomerfromFishbowl(trow As DataRow) As String
        Try


            ' lookup the customername and return a string with the quickbooks listid. 
            Dim reqSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13)
            Dim resp As IResponse = Nothing
            ' Builds a single customer-add request. The name is cut to 41 characters, city and
            ' country to 31, state to 21 and postal code to 13.
            Dim Customeradd As ICustomerAdd = reqSet.AppendCustomerAddRq

            'Set field values for ListIDList, FullNameList, and FromModifiedDate 
            Customeradd.Name.SetValue(Left(trow("billtoname").ToString, 41))
            'Bill Address

            If trow("billToAddress").ToString.Length > 40 Then
                ' An address longer than 40 characters is split over two lines. For 95 characters,
                ' Addr1 gets characters 1–40, slen is 55 and is capped to 40, so Addr2 gets
                ' characters 41–80 and the last 15 are dropped. For 60 characters, Addr2 gets the
                ' remaining 20.
                Customeradd.BillAddress.Addr1.SetValue(Left(trow("billToAddress").ToString, 40))
                Dim slen As Integer
                slen = trow("billToAddress").ToString.Length - 40
                ' Capping slen keeps Substring within 40 characters for Addr2, whatever the total
                ' length.
                If slen > 40 Then
                    slen = 40 'maxlength of string
                End If
                Customeradd.BillAddress.Addr2.SetValue(trow("billToAddress").ToString.Substring(40, slen))
            Else
                ' An address of 40 characters or fewer goes into Addr1 whole and Addr2 stays
                ' unset.
                Customeradd.BillAddress.Addr1.SetValue(trow("billToAddress").ToString)
            End If
            ' State, zip and country come from the row's stateId, zip and countryId columns, each
            ' cut with Left so a shorter value passes unchanged.
            Customeradd.BillAddress.City.SetValue(Left(trow("billtoCity").ToString, 31))
            Customeradd.BillAddress.State.SetValue(Left(trow("billToStateId").ToString, 21))
            Customeradd.BillAddress.PostalCode.SetValue(Left(trow("billtoZip").ToString, 13))
            Customeradd.BillAddress.Country.SetValue(Left(trow("billToCountryId").ToString, 31))

            'Ship Address
            If trow("shipToAddress").ToString.Length > 40 Then
                ' The ship address is split into two 40-character lines by the same rule as the
                ' bill address above.
                Customeradd.ShipAddress.Addr1.SetValue(Left(trow("shipToAddress").ToString, 40))
                Dim slen As Integer
                slen = trow("shipToAddress").ToString.Length - 40
                If slen > 40 Then
                    slen = 40 'maxlength of string
                End If
                Customeradd.ShipAddress.Addr2.SetValue(trow("shipToAddress").ToString.Substring(40, slen))
            Else
                Customeradd.ShipAddress.Addr1.SetValue(trow("shipToAddress").ToString)
            End If
            Customeradd.ShipAddress.City.SetValue(Left(trow("shiptoCity").ToString, 31))
            Customeradd.ShipAddress.State.SetValue(Left(trow("shiptostateid").ToString, 21))
            Customeradd.ShipAddress.PostalCode.SetValue(Left(trow("shiptoZip").ToString, 13))
            Customeradd.ShipAddress.Country.SetValue(Left(trow("shiptoCountryId").ToString, 31))



            ' This gets the data from quickbooks 
            WriteXMLtoLogDirectory(reqSet.ToXMLString, "lastqbfcRequest.txt")
            ' The request XML is written to the log directory before sending, and the response XML
            ' after, under the fixed names lastqbfcRequest.txt and lastqbfcResults.txt.
            Dim lResponseList As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(reqSet)
            WriteXMLtoLogDirectory(lResponseList.ToXMLString, "lastqbfcResults.txt")

            ' walk through the response list and populate response. 

            If QBFunctions.CheckQBResponseForErrors(lResponseList, mQBFunctions.MyQuickBooksCountry, resp) = False Then
                Dim code As Integer = resp.StatusCode
                Dim MyStatusMessage As String = resp.StatusMessage
                Dim StatusSeverity As String = resp.StatusSeverity

                ' Codes 500 and 1 return "error". Any other non-zero code throws, and the catch
                ' below turns that into "error" as well. Code 0 reaches the final Return "error".
                If code = 500 Or code = 1 Then
                    Return "error"
                Else
                    If code = 0 Then
                    Else
                        Throw New Exception("Error: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                                    "StatusCode: " & code & vbCrLf & vbCrLf & "StatusMessage: " & _
                                    MyStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & StatusSeverity)
                    End If
                End If
            Else
                ' Only a customer-add response yields a ListID; any other response type falls
                ' through to "error".
                If resp.Type.GetValue = ENResponseType.rtCustomerAddRs Then
                    Dim lcustret As ICustomerRet = CType(resp.Detail, ICustomerRet) ' this does a cast from IResponseList to ICustomerRetList

                    If lcustret Is Nothing Then
                        Return "error"
                    Else
                        ' The ListID QuickBooks assigned to the new customer is the success
                        ' result.
                        Return lcustret.ListID.GetValue
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every exception, including the status exception thrown above, is logged and reported
            ' to the caller only as "error".
            writeOutToLog(ex)
            Return "error"
        End Try
        ' Reached when the error branch saw code 0 or the response type was not a customer add.
        Return "error"
    End Function

#End Region

End Class
