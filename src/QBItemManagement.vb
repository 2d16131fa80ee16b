' Moves item data between a QuickBooks company file, reached through the QBFC13 request and
' response library, and two other places: a tab-delimited vendor catalog and a local VistaDB
' store. ProcessFile turns the catalog into a DataTable. UpdateItems then walks its rows, looks up
' each non-inventory item with GetItemListid, and pushes the new price and barcode with
' UpdateSelectedValues, writing each outcome back into the row. In the other direction,
' UpdateListofItems and UpdateItemInventory download item and item-site lists page by page through
' the iterator, and the per-type Update methods replace stored rows by deleting and then inserting
' them. Every QuickBooks call goes through the shared QBFunctions helper, and every long loop
' reports to and polls the shared multi-step status form.
Imports System.IO
Public Class QBItemManagement
    ''' <summary>
    ''' QBFC Component- Item section
    ''' 
    ''' Feb 2017
    ''' </summary>
    ''' <remarks>03/09/2017 Add Non-inventory section</remarks>
    Dim mQBSession As QBFC13Lib.QBSessionManager
    ''' <summary>
    ''' Shared helper that supplies the open connection through QBConnection.DoRequests, the
    ''' request-set factory and the country value used when checking replies. Every QuickBooks
    ''' request in this class is built and sent through it.
    ''' </summary>
    Dim mQBFunctions As QBFunctions
    ''' <summary>
    ''' Becomes True when UpdateItems or one of the parse loops sees the status form's cancel flag.
    ''' A caller can read it afterwards to tell that a run stopped early rather than finished.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Status form shared by all long operations. Its progress bar and labels are reset at the
    ''' start of each run or page, and its getIsCanceled flag is polled inside every loop so a
    ''' cancel click stops the work between records.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus
    ''' <summary>
    ''' Page size for the iterator queries, read from settings once when the object is created. It
    ''' is sent as MaxReturned on each page, and it is also the threshold used to decide whether a
    ''' first page was complete when estimating the total count.
    ''' </summary>
    Public iterationNumber As Integer = My.Settings.IterationCount


    ''' <summary>
    ''' Called internally with True when a loop notices the form's cancel flag. A caller can also
    ''' clear the flag before starting another run.
    ''' </summary>
    Public Sub setIsCanceled(c As Boolean)
        IsCanceled = c
    End Sub
    ''' <summary>
    ''' Reports whether a run stopped on cancel. The code here only ever sets the flag to True, so
    ''' it stays True until a caller resets it with setIsCanceled.
    ''' </summary>
    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function

    ''' <summary>
    ''' Both arguments are only stored. The QBFunctions instance must already hold a usable
    ''' connection, because every later request is sent through it without being opened here.
    ''' </summary>
    Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus
    End Sub

    ''' <summary>
    ''' Reads a tab-delimited catalog into a new table, one row per line, filling the first five
    ''' columns from fields 0 to 4. Listid, ErrorMsg and EditSequence start empty and are filled
    ''' later by UpdateItems. Any failure, including a missing file or a line with fewer than five
    ''' fields, is logged and makes the method return Nothing rather than a partial table.
    ''' </summary>
    Public Function ProcessFile(strfilepath As String) As DataTable
        'returns a data table from the file
        Dim myComplete_PartCatalog As DataTable
        myComplete_PartCatalog = New DataTable
        ' UpdateItems reads these columns by name, so renaming any of them here needs the same
        ' change there.
        myComplete_PartCatalog.Columns.Add("ItemNumber") ' QB name
        myComplete_PartCatalog.Columns.Add("Description") ' QB Name Description
        myComplete_PartCatalog.Columns.Add("UPC") ' QB Name SalesDesc
        myComplete_PartCatalog.Columns.Add("NewPrice")
        myComplete_PartCatalog.Columns.Add("UOM")
        myComplete_PartCatalog.Columns.Add("Listid")
        myComplete_PartCatalog.Columns.Add("ErrorMsg")
        myComplete_PartCatalog.Columns.Add("EditSequence")

        Try

            ' A missing file is turned into an ApplicationException that the Catch below logs, so
            ' the caller only ever sees the Nothing result.
            If File.Exists(strfilepath) Then
                Dim myreader As StreamReader
                myreader = New StreamReader(strfilepath)
                ' Using disposes the reader and closes the file even when a short line throws
                ' partway through the loop.
                Using myreader
                Dim arr() As String
                Dim row As DataRow
                ' Peek returns -1 at the end of the stream, so each pass reads exactly one line. A
                ' blank line splits into a single empty field, so arr(1) throws and the whole file
                ' yields Nothing.
                Do While myreader.Peek <> -1
                    ' Example: the line A100, Widget, 0123456, 9.95, EA separated by tabs gives
                    ' ItemNumber A100, Description Widget, UPC 0123456, NewPrice 9.95 and UOM EA.
                    ' Fields after the fifth are ignored.
                    arr = myreader.ReadLine().Split(vbTab)
                    row = myComplete_PartCatalog.NewRow
                    row.Item("ItemNumber") = arr(0).ToString
                    row.Item("Description") = arr(1).ToString
                    row.Item("UPC") = arr(2).ToString
                    row.Item("NewPrice") = arr(3).ToString
                    row.Item("UOM") = arr(4).ToString
                    myComplete_PartCatalog.Rows.Add(row)
                Loop
                End Using
            Else
                ' The message carries the full path so the log shows which file was missing.
                Throw New ApplicationException(strfilepath & " does not exist!")
            End If
            Return myComplete_PartCatalog
        Catch ex As Exception
            ' Logging replaces the exception, so callers must test the result for Nothing before
            ' using it.
            Call writeOutToLog(ex)
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' Looks up one non-inventory item by exact name and returns its ListID. It also stores the
    ''' item's EditSequence through the ByRef argument, so the caller can send a modify request. NA
    ''' means not found, no data, or an error while reading the reply, while other non-zero statuses
    ''' throw. An empty string comes back when the reply is not of the expected type, or when the
    ''' first branch sees status 0.
    ''' </summary>
    Public Function GetItemListid(ByRef strEditSequence As String, ByVal strItemName As String) As String

        'QBFC Session set ready to build the XML request of <ItemQueryRq>
        Dim msgSetRequest_Que As QBFC13Lib.IMsgSetRequest
        ' Each lookup asks the helper for its own request set, so only this one query is sent.
        msgSetRequest_Que = mQBFunctions.SetRequestObject(True, 13, 0)


        'Send qbfc request to Quickbooks 
        Dim responseType As QBFC13Lib.IResponse = Nothing
        Dim listItems As QBFC13Lib.IItemNonInventoryRetList = Nothing
        Dim mItem As QBFC13Lib.IItemNonInventoryRet
        ' Stays empty unless a match is found; the fall-through paths at the end return it
        ' unchanged.
        Dim listid As String = ""
        Dim itemQueryRq As QBFC13Lib.IItemNonInventoryQuery
        itemQueryRq = msgSetRequest_Que.AppendItemNonInventoryQueryRq

        ' The name filter matches names ending with the text rather than equal to it, so the reply
        ' can hold several items. For example, a search for A100 also returns XA100, which the
        ' exact comparison in the loop below rejects.
        itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(QBFC13Lib.ENMatchCriterion.mcEndsWith)
        itemQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.ORNameFilter.NameFilter.Name.SetValue(strItemName)
        ' CheckQBResponseForErrors fills responseType from the reply. The False branch reads its
        ' status code, and the True branch reads the items it returned.
        If Not (QBFunctions.CheckQBResponseForErrors(mQBFunctions.QBConnection.DoRequests(msgSetRequest_Que), mQBFunctions.MyQuickBooksCountry, responseType)) Then
            With responseType

                ' Data was not returned.. Is OK?
                ' Status code of 0 with creating the Item that is returned 
                ' status code of 1 means no data returned
                Select Case responseType.StatusCode
                    ' Status 1 is tested before the range case below, and Select Case takes the
                    ' first branch that matches. The status form is told there is nothing to
                    ' process, and the caller treats the item as absent.
                    Case 1
                        mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                        Return "NA"
                    ' Any other non-zero status stops the lookup with an exception that carries
                    ' the code, message and severity, and doubled quotation marks in the message
                    ' are shown as <empty>. Status 0 matches neither case and falls through to
                    ' return the empty listid.
                    Case < 0, > 0
                        Throw New Exception("Error: QuickBooks has returned the following important error:" & vbNewLine _
            & vbNewLine & "StatusCode: " & responseType.StatusCode & vbNewLine _
            & vbNewLine & "StatusMessage: " & responseType.StatusMessage.Replace("""""", "<empty>") _
            & vbNewLine & vbNewLine & "StatusSeverity: " & responseType.StatusSeverity)

                End Select
            End With   ''With responseType
        Else
            ' Errors while reading the reply are logged and reported as NA. UpdateItems then marks
            ' the row as bypassed instead of aborting the whole catalog.
            Try
                ' it seemed crashing if not valid 
                If responseType.Type.GetValue() = 1102 Then
                    listItems = responseType.Detail
                    ' A missing detail list means nothing matched the filter.
                    If listItems Is Nothing Then
                        Return "NA"
                    End If

                    ' Returns at the first item whose name equals the requested name exactly. The
                    ' EditSequence is taken from that same item, so a later modify request refers
                    ' to the revision this query saw.
                    For cpt = 0 To listItems.Count - 1
                        mItem = listItems.GetAt(cpt)

                        ' check for match.. might not be EXACT
                        If mItem.Name.GetValue() = strItemName Then
                            listid = mItem.ListID.GetValue()
                            strEditSequence = mItem.EditSequence.GetValue()
                            Return listid
                        End If
                    Next
                    'did not find in the list
                    Return "NA"
                End If
            Catch ex As Exception
                Call writeOutToLog(ex)
                Return "NA"
            End Try
        End If
        ' Reached only by the paths that neither matched nor returned NA, so the value here is the
        ' empty string.
        Return listid


    End Function
    ''' <summary>
    ''' Pushes each catalog row's price and barcode to its QuickBooks non-inventory item, and
    ''' records in ErrorMsg whether the row was updated, bypassed or rejected, along with its Listid
    ''' and EditSequence. Returns True once every row has been processed, and False when cancelled
    ''' or when an exception ends the run. Rows already updated before that point stay updated in
    ''' QuickBooks.
    ''' </summary>
    Public Function UpdateItems(ByRef dtCompletePartCatalog As DataTable, strPrefix As String, strSuffix As String) As Boolean
        Try
            ' Counts the rows that QuickBooks accepted.
            Dim i As Decimal = 0
            Dim myrow As DataRow

            ' The bar and counter are reset here because the same form may still show values from
            ' an earlier step.
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = 0

            ' Progress runs over zero-based indexes: with 10 rows the maximum is 9. With no rows,
            ' Math.Max keeps the maximum at 0 while the label shows -1. The count passes through a
            ' string and back to a number by implicit conversion.
            mMultistepStatus.MyProgressBar.Maximum = Math.Max(0, dtCompletePartCatalog.Rows.Count.ToString - 1)
            mMultistepStatus.lblMaximumRecord.Text = dtCompletePartCatalog.Rows.Count.ToString - 1
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            ' The labels switched on below show a "current of maximum" counter for this step.
            mMultistepStatus.lblDataType.Text = "Updating QB with Vendor Catalog"
            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.lblOF.Visible = True
            mMultistepStatus.CurrentRecordNumber.Visible = True
            mMultistepStatus.Refresh()

            For Each myrow In dtCompletePartCatalog.Rows
                ' Cancellation is checked before each row, so the row in progress when cancel is
                ' pressed is finished first. Rows not reached keep an empty ErrorMsg.
                If mMultistepStatus.getIsCanceled Then
                    setIsCanceled(True)
                    Return False
                End If
                Dim listid As String = ""
                ' Check if the item from the CSV is actually in the QB file
                myrow.Item("EditSequence") = ""
                ' The searched name is prefix, then ItemNumber, then suffix. For example, prefix
                ' V-, ItemNumber 100 and suffix -B look up V-100-B.
                listid = GetItemListid(myrow.Item("EditSequence"), strPrefix + myrow.Item("ItemNumber") + strSuffix)
                ' Any value other than NA is used as a ListID, including the empty string that
                ' GetItemListid returns on some paths.
                If listid <> "NA" Then

                    ' Listid is stored before the update is attempted, so the row shows which item
                    ' was targeted whatever the outcome.
                    myrow.Item("Listid") = listid
                    ' The EditSequence just read is sent with the modify request, so the update
                    ' applies to the revision the lookup saw. Price and barcode are passed as text
                    ' straight from the catalog.
                    Dim retstr As String = UpdateSelectedValues(listid, myrow.Item("NewPrice"), myrow.Item("UPC"), myrow.Item("EditSequence"))
                    ' Only the exact text OK counts as success. Any other text, such as a status
                    ' message or fail, is stored as the row's ErrorMsg, and the loop moves on to
                    ' the next row.
                    If retstr = "OK" Then
                        myrow.Item("ErrorMsg") = "QB updated"
                        i = i + 1
                    Else
                        myrow.Item("ErrorMsg") = retstr
                        myrow.Item("Listid") = listid
                    End If
                Else
                    ' Rows whose item cannot be found are skipped and labelled, not created in
                    ' QuickBooks.
                    myrow.Item("Listid") = ""
                    myrow.Item("ErrorMsg") = "Bypassed-not in QB"
                End If
                ' The counter is text, so adding 1 relies on implicit string-to-number conversion;
                ' for example, 4 becomes 5.
                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = mMultistepStatus.CurrentRecordNumber.Text + 1
                mMultistepStatus.Refresh()
                ' The short sleep and DoEvents let the form repaint and handle a cancel click
                ' between rows, because this loop does not yield otherwise.
                Threading.Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()

            Next
            ' True means every row was visited, not that every row succeeded; each row's ErrorMsg
            ' holds its own outcome.
            Return True

        Catch aex As ApplicationException
            ' ApplicationException comes from UpdateSelectedValues when a request cannot be built,
            ' or when sending fails unexpectedly. It is shown to the user and ends the whole run.
            Dim myErr As New ErrorMessage
            myErr.txtErrorMessage.Text = aex.Message.ToString + vbNewLine
            myErr.ShowDialog()
            myErr.Dispose()

            Return False
        Catch ex As Exception  'crash
            ' Any other exception is only logged. Both handlers return False and leave the
            ' remaining rows unprocessed.
            Call writeOutToLog(ex)

            Return False
        End Try

    End Function
    ''' <summary>
    ''' Sends one non-inventory modify request that sets the barcode and sales price of the item
    ''' with the given ListID and EditSequence. Returns OK on success, text starting with Error:
    ''' when QuickBooks rejects the request, or fail when reading the reply raised an
    ''' ApplicationException. Failures while building the request, and other exceptions while
    ''' sending, are rethrown as ApplicationException.
    ''' </summary>
    Function UpdateSelectedValues(ByVal strListid As String, strNewPrice As String, strNewBarcode As String, strEditSequence As String) As String
        '' Purpose: update selected feilds in Item records such as sales price and book number
        '' Returns: OK= success, anything else is error message and StopProcessing 

        Dim msgSetRequest_Que As QBFC13Lib.IMsgSetRequest
        msgSetRequest_Que = mQBFunctions.SetRequestObject(True, 13, 0)

        Dim IitemModifyRq As QBFC13Lib.IItemNonInventoryMod
        Try
            ' Building the request sits in its own Try, so bad input values are reported
            ' separately from communication failures.
            IitemModifyRq = msgSetRequest_Que.AppendItemNonInventoryModRq
            IitemModifyRq.ListID.SetValue(strListid)
            ' QuickBooks compares this EditSequence with the item's current one, so it must come
            ' from a recent query such as GetItemListid, or the modify is refused.
            IitemModifyRq.EditSequence.SetValue(strEditSequence)
            IitemModifyRq.BarCode.BarCodeValue.SetValue(strNewBarcode)
            ' Both barcode flags are set to True: the library's options to assign a barcode that
            ' is already in use and to override the current value.
            IitemModifyRq.BarCode.AssignEvenIfUsed.SetValue(True)
            IitemModifyRq.BarCode.AllowOverride.SetValue(True)
            ' The price arrives as catalog text. A value that cannot be converted throws here, and
            ' the Catch below logs it and rethrows it as ApplicationException.
            IitemModifyRq.ORSalesPurchaseMod.SalesAndPurchaseMod.SalesPrice.SetValue(strNewPrice)
        Catch ex As Exception
            Call writeOutToLog(ex, True, "Failure while building request to QuickBooks")
            ' Rethrowing as ApplicationException makes UpdateItems show the message in its dialog
            ' and stop the run.
            Throw New ApplicationException(ex.Message)
        End Try
        Try
            ' Do the request and get back a response 
            Dim msgSetResponse_Clone As QBFC13Lib.IMsgSetResponse
            ' The request is sent inside the second Try, so transport failures are logged with
            ' their own message.
            msgSetResponse_Clone = mQBFunctions.QBConnection.DoRequests(msgSetRequest_Que)

            Dim responseClone As QBFC13Lib.IResponse = Nothing
            ' When the check returns True, the status is not examined and the method returns OK.
            If Not (QBFunctions.CheckQBResponseForErrors(msgSetResponse_Clone, mQBFunctions.MyQuickBooksCountry, responseClone)) Then
                With responseClone

                    ' Data was not returned.. Is OK?
                    ' Status code of 0 with creating the Item that is returned 
                    ' status code of 1 means no data returned
                    Select Case responseClone.StatusCode
                        ' Status 0 leaves the Select and falls through to the OK return.
                        Case 0 ' Everything OK
                            Exit Select
                        ' Any non-zero status, including 1, shows a dialog and returns the message
                        ' and severity for the row's ErrorMsg. Because nothing is thrown,
                        ' UpdateItems continues with later rows.
                        Case > 0, < 0
                            Dim myErr As New ErrorMessage
                            myErr.imgErrortype.Image = My.Resources.imgError
                            myErr.lblHeader.Text = "Darn, it seems QuickBooks didn't like our request to update this item. " & vbNewLine & " QB returned status= " & responseClone.StatusSeverity
                            myErr.txtErrorMessage.Text = "Error code#: " & responseClone.StatusCode.ToString & vbNewLine & responseClone.StatusMessage
                            myErr.ShowDialog()
                            myErr.Dispose()
                            Return "Error: " & responseClone.StatusMessage & vbNewLine & responseClone.StatusSeverity

                    End Select
                End With
            End If

            Return "OK" ' all ok

        Catch ex As ApplicationException
            ' An ApplicationException here is only logged, and execution reaches the fail return
            ' below.
            Call writeOutToLog(ex, True, "90:Failure while getting response from QuickBooks.")

        Catch ex As Exception
            ' Other exceptions are logged and rethrown as ApplicationException, which UpdateItems
            ' reports in its dialog before stopping.
            Call writeOutToLog(ex, True, "93:Failure while geting response from QuickBooks.")
            Throw New ApplicationException(ex.Message)
        End Try
        ' The only way to reach this return is through the ApplicationException handler above.
        Return "fail"

    End Function


    ''' <summary>
    ''' Downloads the item list page by page and stores each page in tblItems through
    ''' ParseItemsQueryRq. With a date string, only items modified since then are requested; with an
    ''' empty string, all items are requested. It stops on status 1 (no data), on cancellation, or
    ''' when the iterator reports nothing left, and throws on other non-zero statuses.
    ''' </summary>
    Public Sub UpdateListofItems(Optional strModifiedFromdatetime As String = "")
        'Purpose: this procedure updates or inserts latest data with data returned from data QB
        'Remarks : SetRequestObject already encoded the xml 
        'Get data returned from QB 
        'Parse the ItemList depends on type
        'Insert or add to the local instance of DW
        Dim msgSetRequest_Que = mQBFunctions.SetRequestObject(True, 13, 0)

        'AppendItemQueryRq - <ItemQueryRq>
        Dim itemQueryRq As QBFC13Lib.IItemQuery
        itemQueryRq = msgSetRequest_Que.AppendItemQueryRq
        ' DateTime.Parse uses the current culture and throws on text it cannot read. That
        ' exception leaves the method before any request is sent.
        If strModifiedFromdatetime <> "" Then
            itemQueryRq.ORListQuery.ListFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime), False)
        End If
        ' iterator support better for large number of items
        itemQueryRq.iterator.SetValue(QBFC13Lib.ENiterator.itStart)
        ' itStart, set just above, opens a new iterator, and MaxReturned caps each page at
        ' iterationNumber items.
        itemQueryRq.ORListQuery.ListFilter.MaxReturned.SetValue(iterationNumber)
        ' Only the first page is requested here; later pages are requested at the bottom of the
        ' method, which then jumps back to the label.
        Dim msgSetResponse_Query = mQBFunctions.QBConnection.DoRequests(msgSetRequest_Que)
        ' without the iterator support, if there are result
        Dim CurrentCount As Integer = 0
        ' Estimated total item count. It is fixed on the first page and used as the progress bar
        ' maximum for every page.
        Dim MaxCount As Integer = 0

' Each continuation request jumps back here. The Dim below resets responseType to Nothing on every
' pass, because a local initializer runs each time it is reached.
goNextQBIterator:
        ' With iterator support, if there are more result
        Dim responseType As QBFC13Lib.IResponse = Nothing

        ' The check fills responseType. The False branch handles status codes, and the True branch
        ' parses the items.
        If Not (mQBFunctions.CheckQBResponseForErrors(msgSetResponse_Query, mQBFunctions.MyQuickBooksCountry, responseType)) Then

            Select Case responseType.StatusCode
                ' Status 1 on the first page means there are no items, or none modified since the
                ' date. The step is marked complete and the method ends without touching tblItems.
                Case 1  'No data found
                    writeOutToLog("UpdateListOfItems: No data Found!")
                    mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                    Exit Sub
                Case 0  'Ok
                    ' 0 Means no error
                    ' -1 Message Set does not permit processing

                    '----------------------
                    ' When it generates errors, the TEX sets 
                    ' iteratorRemainingCount and iteratorID. QBFC handles this and keeps on calling the 
                    ' QuickBooks until it gets all the items.
                    '----------------------   
                    Exit Select
                ' Any other status stops the download with its code, message and severity. Pages
                ' stored earlier remain in tblItems.
                Case Else
                    Throw New Exception("Err in UpdateListofItems: QuickBooks has returned the following important error:" & vbNewLine _
& vbNewLine & "StatusCode: " & responseType.StatusCode & vbNewLine _
& vbNewLine & "StatusMessage: " & responseType.StatusMessage.Replace("""""", "<empty>") _
& vbNewLine & vbNewLine & "StatusSeverity: " & responseType.StatusSeverity)

            End Select
        Else
            Try
                ' The status of the first response in the set is checked again before its items
                ' are read.
                If msgSetResponse_Query.ResponseList.GetAt(0).StatusCode = 0 Then
                    Dim respType = TryCast(responseType.Detail, QBFC13Lib.IORItemRetList)
                    ' The total is computed only once. If the first page holds fewer items than a
                    ' full page, it is the whole list; otherwise it is the page size plus the
                    ' count the iterator reports as remaining. Example: page size 100 with 250
                    ' items gives 100 + 150 = 250.
                    If MaxCount = 0 Then
                        If respType.Count < iterationNumber Then
                            MaxCount = respType.Count
                        Else
                            MaxCount = responseType.iteratorRemainingCount + iterationNumber
                        End If
                    End If
                    ' CurrentCount is the number of items stored from earlier pages, so the third
                    ' page of the example starts the progress bar at 200.
                    ParseItemsQueryRq(respType, CurrentCount, MaxCount, True)

                    ' Support for iteration 
                    CurrentCount = CurrentCount + respType.Count
                End If

            Catch ex As Exception
                ' Logged and rethrown, so a failure on any page ends the download; pages already
                ' processed stay saved.
                Call writeOutToLog(ex)
                Throw

            End Try

        End If

        ' Continues while items remain and the form has not been cancelled. The same request set
        ' is sent again with the iterator ID and itContinue, so QuickBooks returns the next page
        ' of the same query.
        If responseType.iteratorRemainingCount > 0 AndAlso Not mMultistepStatus.getIsCanceled Then
            'Send request again until iteratorRemainingCount = 0
            itemQueryRq.iteratorID.SetValue(responseType.iteratorID)
            itemQueryRq.iterator.SetValue(QBFC13Lib.ENiterator.itContinue)

            msgSetResponse_Query = mQBFunctions.QBConnection.DoRequests(msgSetRequest_Que)
            ' Jumping back reruns the status checks and parsing for the new reply.
            GoTo goNextQBIterator
        End If

    End Sub
#Region "Parses"

    ''' <summary>
    ''' To store the QB data to the local DW so the synchronization can be made correctly
    ''' Synchro process can be proceed later to find out the discrepancies or conflict
    ''' </summary>
    ''' <param name="objItemList"></param>
    ''' <remarks></remarks>
    Private Sub ParseItemsQueryRq(objItemList As QBFC13Lib.IORItemRetList,
                                  iteratorCnt As Integer, maxCnt As Integer,
                                  IsAcctActive As Boolean)
        ' Stores one page of the item list. Each entry is dispatched, according to which typed
        ' part is present, to the matching Update method. Only service, non-inventory, inventory,
        ' sales-tax and other-charge entries are saved; entries of other kinds only advance the
        ' progress bar. Errors propagate so that the paging loop stops.
        Dim ssUpdt As New frmStatus

        'Purpose: this procedure updates or inserts latest data with data returned from data QB
        'Tables : Item 
        '
        'Updates via QBFC
        Try
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = iteratorCnt

            ' The bar is set to this page's place in the overall count: the maximum is the total,
            ' and the value starts at the number of items already handled.
            mMultistepStatus.MyProgressBar.Maximum = maxCnt
            mMultistepStatus.lblMaximumRecord.Text = maxCnt
            mMultistepStatus.MyProgressBar.Value = iteratorCnt
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting Item List..."
            mMultistepStatus.Refresh()

            For i = 0 To objItemList.Count - 1
                ' Do we need update- it may be not OK.. missing info

                If (objItemList.GetAt(i).ItemServiceRet IsNot Nothing) Then

                    UpdateServiceItem(objItemList.GetAt(i).ItemServiceRet)
                End If
                If (objItemList.GetAt(i).ItemNonInventoryRet IsNot Nothing) Then
                    UpdateNonInventoryItem(objItemList.GetAt(i).ItemNonInventoryRet)
                End If
                If (objItemList.GetAt(i).ItemInventoryRet IsNot Nothing) Then
                    UpdateInventoryItem(objItemList.GetAt(i).ItemInventoryRet)
                End If
                If (objItemList.GetAt(i).ItemSalesTaxRet IsNot Nothing) Then
                    UpdateSalesTaxItem(objItemList.GetAt(i).ItemSalesTaxRet)
                End If
                If (objItemList.GetAt(i).ItemOtherChargeRet IsNot Nothing) Then
                    UpdateOtherChargeItem(objItemList.GetAt(i).ItemOtherChargeRet)
                End If

                ' PerformStep stops at Maximum, so the bar cannot run past the estimated total.
                mMultistepStatus.MyProgressBar.PerformStep()
                ' The label shows the zero-based position in the whole list; for example, the
                ' first item of a page that starts at 100 displays 100.
                mMultistepStatus.CurrentRecordNumber.Text = i + iteratorCnt
                mMultistepStatus.Refresh()

                ' DoEvents lets the cancel click be handled between items.
                System.Windows.Forms.Application.DoEvents()
                ' Checked after each item, so cancel takes effect in the middle of a page. Items
                ' already stored remain, and UpdateListofItems sees the same flag and asks for no
                ' further page.
                If mMultistepStatus.getIsCanceled = True Then
                    setIsCanceled(True)
                    Exit Sub
                End If

            Next

        Catch ex As ApplicationException
            ' ApplicationException is logged with the extra flag and rethrown unchanged. Other
            ' exceptions are also written to the application log before they are rethrown.
            writeOutToLog(ex, True)
            Throw

        Catch ex As Exception
            writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbNewLine & ex.StackTrace, TraceEventType.Error)
            Throw

        Finally
            ssUpdt.Close()
            ssUpdt.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the stored row for one service item. It deletes any tblItems row with the same
    ''' ListID for the active company file, then inserts a new row whose columns are only the fields
    ''' QuickBooks returned. The column list and the VALUES list grow together, one column name for
    ''' each value appended, so their counts and order always match.
    ''' </summary>
    Public Sub UpdateServiceItem(objItemRet As QBFC13Lib.IItemServiceRet)

        Dim mSQLCommand As String = ""
        Dim mSQLValues As String = ""
        Dim strActiveFileGUID As String = ""
        ' A new connection is opened and closed for each item; the connection string comes from
        ' settings.
        Dim cnIW As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim CommandIW As New VistaDB.Provider.VistaDBCommand
        Dim dtTimeStamp As String = Now.ToString()

        Try

            '' now save data to local DW  
            cnIW.Open()

            CommandIW.Connection = cnIW

            ' The active file GUID scopes both the delete and the insert, so rows belonging to
            ' different company files are kept apart in the same table.
            strActiveFileGUID = getActiveGuid()
            '' Check if this is existing in Database
            Dim mSQLQuery As String = "Delete from tblItems where [ItemListId] = @ItemListId and ActiveFileGUID = @ActiveFileGUID"

            CommandIW.CommandText = mSQLQuery
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            ' Deleting first makes the later insert act as an update. An item seen for the first
            ' time simply deletes nothing.
            CommandIW.ExecuteNonQuery()
            ' Cleared because the insert adds @ItemListId and @ActiveFileGUID again. Leaving the
            ' old ones would duplicate those names and shift AppendParameter's numbering, which is
            ' based on the parameter count.
            CommandIW.Parameters.Clear()



            ' Only the leading columns are fixed. Each optional field below adds its column name
            ' here and its parameter to mSQLValues.
            mSQLCommand = "Insert into tblItems ([ItemListId],[ActiveFileGUID],[EditSequence],[ItemName],[IsActive],[ItemType]"
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.Parameters.AddWithValue("@EditSequence", objItemRet.EditSequence.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ItemName", objItemRet.Name.GetValue().ToString)
            ' IsActive is joined in as text rather than passed as a parameter, so it appears as
            ' True or False in the SQL. The type is a fixed literal that distinguishes service
            ' rows in the shared table.
            mSQLValues = ") values (@ItemListId,@ActiveFileGUID,@EditSequence,@ItemName," & _
                objItemRet.IsActive.GetValue() & ",'SERVICE'"

            If objItemRet.FullName IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ItemFullName]"
                ' AppendParameter names each value from the current parameter count. After the
                ' four named parameters, the first optional value is @p4, the next @p5, and so on.
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.FullName.GetValue().ToString)
            End If


            If objItemRet.TimeCreated IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeCreated]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeCreated.GetValue().ToString)
            End If

            If objItemRet.TimeModified IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeModified]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeModified.GetValue().ToString)
            End If
            If objItemRet.BarCodeValue IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[BarCodeValue]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.BarCodeValue.GetValue().ToString)
            End If

            ' Each reference adds its ListID and its name as separate optional columns, so either
            ' can be stored without the other.
            If objItemRet.ClassRef IsNot Nothing Then
                If objItemRet.ClassRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ClassRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.FullName.GetValue().ToString)
                End If
            End If

            If objItemRet.ParentRef IsNot Nothing Then
                If objItemRet.ParentRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ParentRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.FullName.GetValue().ToString)
                End If
            End If


            If objItemRet.Sublevel IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[Sublevel]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.Sublevel.GetValue().ToString)
            End If

            If objItemRet.UnitOfMeasureSetRef IsNot Nothing Then
                If objItemRet.UnitOfMeasureSetRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[UOMSetListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.UnitOfMeasureSetRef.ListID.GetValue().ToString)
                End If

                If objItemRet.UnitOfMeasureSetRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[UOMName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.UnitOfMeasureSetRef.FullName.GetValue().ToString)
                End If
            End If

            If objItemRet.SalesTaxCodeRef IsNot Nothing Then
                If objItemRet.SalesTaxCodeRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.ListID.GetValue().ToString)
                End If

                If objItemRet.SalesTaxCodeRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.FullName.GetValue().ToString)
                End If
            End If
            ' Sales-only and sales-and-purchase data arrive in different branches, and each fills
            ' its own columns. Desc and Price versus SalesDesc and SalesPrice therefore show which
            ' form the item uses.
            If objItemRet.ORSalesPurchase IsNot Nothing Then

                If objItemRet.ORSalesPurchase.SalesOrPurchase IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesOrPurchase.Desc IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[Desc]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.Desc.GetValue.ToString)
                    End If

                    If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice IsNot Nothing Then
                        ' Price and PricePercent are alternatives in the reply; whichever is
                        ' present is stored.
                        If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.Price IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[Price]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.Price.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.PricePercent IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[PricePercent]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.PricePercent.GetValue.ToString)
                        End If

                        If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef IsNot Nothing Then
                            If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.ListID IsNot Nothing Then
                                mSQLCommand = mSQLCommand & ",[AccountListId]"
                                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.ListID.GetValue.ToString)
                            End If
                            If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.FullName IsNot Nothing Then
                                mSQLCommand = mSQLCommand & ",[AccountName]"
                                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.FullName.GetValue.ToString)
                            End If
                        End If
                    End If
                End If


                If objItemRet.ORSalesPurchase.SalesAndPurchase IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.SalesDesc IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[SalesDesc]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.SalesPrice IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[SalesPrice]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.SalesPrice.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef IsNot Nothing Then
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.ListID IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[IncomeAccountListId]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.ListID.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[IncomeAccountName]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName.GetValue.ToString)
                        End If
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseDesc IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[PurchaseDesc]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseDesc.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[PurchaseCost]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef IsNot Nothing Then
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.ListID IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[ExpenseAccountListId]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.ListID.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[ExpenseAccountName]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName.GetValue.ToString)
                        End If
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef IsNot Nothing Then
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.ListID IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[PrefVendorListId]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.ListID.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.FullName IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[PrefVendorName]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.FullName.GetValue.ToString)
                        End If
                    End If


                End If

            End If


            ' Closes the statement. Example with only FullName present: Insert into tblItems
            ' ([ItemListId],[ActiveFileGUID],[EditSequence],[ItemName],[IsActive],[ItemType],[ItemFullName])
            ' values (@ItemListId,@ActiveFileGUID,@EditSequence,@ItemName,True,'SERVICE',@p4).
            mSQLCommand = mSQLCommand & mSQLValues & ")"

            Try
                CommandIW.CommandText = mSQLCommand

                CommandIW.ExecuteNonQuery()
            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' Error 250 is reported as a duplicate item: the user is told in a message box,
                ' the error is logged, and a short ApplicationException ends the page. Any other
                ' database error is logged together with the SQL text and wrapped with the
                ' original as its inner exception.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateServiceItem: Duplicate Item detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Items mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Item detected.")
                    Throw New ApplicationException("Duplicate Item detected")
                Else
                    writeOutToLog(ex, False, mSQLCommand)

                    Throw New ApplicationException("Err in UpdateServiceItem: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try

        Catch ex As ApplicationException
            Throw

        Catch ex As Exception
            writeOutToLog(ex)
            ' Any other failure is logged and wrapped with its message and stack trace, and the
            ' original is kept as the inner exception.
            Throw New ApplicationException("Err in UpdateServiceItem: The update Item program failed so the Item List may be out of sync!" & vbNewLine _
                                      & ex.Message & vbNewLine & ex.StackTrace, ex)
        Finally
            ' Runs on every path, so each item's connection is closed even when the delete or
            ' insert fails.
            cnIW.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Stores one non-inventory item using the same delete-then-insert scheme as the service item,
    ''' with type NONINVENTORY. It adds ManufacturerPartNumber and ExternalGUID columns and writes
    ''' the sub-level to the SubLevel column.
    ''' </summary>
    Public Sub UpdateNonInventoryItem(objItemRet As QBFC13Lib.IItemNonInventoryRet)

        Dim mSQLCommand As String = ""
        Dim mSQLValues As String = ""
        Dim strActiveFileGUID As String = ""
        Dim cnIW As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim CommandIW As New VistaDB.Provider.VistaDBCommand
        Dim dtTimeStamp As String = Now.ToString()

        Try

            '' now save data to local DW  
            cnIW.Open()

            CommandIW.Connection = cnIW

            strActiveFileGUID = getActiveGuid()
            '' Check if this is existing in Database
            Dim mSQLQuery As String = "Delete from tblItems where [ItemListId] = @ItemListId and ActiveFileGUID = @ActiveFileGUID"

            CommandIW.CommandText = mSQLQuery
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.ExecuteNonQuery()
            ' Without this Clear, the insert would carry six parameters before the first optional
            ' value, and that value would be named @p6 instead of @p4.
            CommandIW.Parameters.Clear()



            mSQLCommand = "Insert into tblItems ([ItemListId],[ActiveFileGUID],[EditSequence],[ItemName],[IsActive],[ItemType]"
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.Parameters.AddWithValue("@EditSequence", objItemRet.EditSequence.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ItemName", objItemRet.Name.GetValue().ToString)
            ' The literal NONINVENTORY is what separates these rows from the other kinds in
            ' tblItems.
            mSQLValues = ") values (@ItemListId,@ActiveFileGUID,@EditSequence,@ItemName," & _
                objItemRet.IsActive.GetValue() & ",'NONINVENTORY'"

            If objItemRet.FullName IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ItemFullName]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.FullName.GetValue().ToString)
            End If


            If objItemRet.TimeCreated IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeCreated]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeCreated.GetValue().ToString)
            End If

            If objItemRet.TimeModified IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeModified]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeModified.GetValue().ToString)
            End If
            If objItemRet.BarCodeValue IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[BarCodeValue]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.BarCodeValue.GetValue().ToString)
            End If

            If objItemRet.ClassRef IsNot Nothing Then
                If objItemRet.ClassRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ClassRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.FullName.GetValue().ToString)
                End If
            End If


            If objItemRet.ParentRef IsNot Nothing Then
                If objItemRet.ParentRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ParentRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.FullName.GetValue().ToString)
                End If
            End If

            If objItemRet.UnitOfMeasureSetRef IsNot Nothing Then
                If objItemRet.UnitOfMeasureSetRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[UOMSetListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.UnitOfMeasureSetRef.ListID.GetValue().ToString)
                End If

                If objItemRet.UnitOfMeasureSetRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[UOMName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.UnitOfMeasureSetRef.FullName.GetValue().ToString)
                End If
            End If

            If objItemRet.SalesTaxCodeRef IsNot Nothing Then
                If objItemRet.SalesTaxCodeRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.ListID.GetValue().ToString)
                End If

                If objItemRet.SalesTaxCodeRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.FullName.GetValue().ToString)
                End If
            End If


            If objItemRet.Sublevel IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[SubLevel]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.Sublevel.GetValue().ToString)
            End If

            ' Part number and external GUID are written only by this method and the inventory
            ' method.
            If objItemRet.ManufacturerPartNumber IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ManufacturerPartNumber]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ManufacturerPartNumber.GetValue().ToString)
            End If
            If objItemRet.ExternalGUID IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ExternalGUID]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ExternalGUID.GetValue().ToString)
            End If
            ' Sales-only items fill Desc, Price or PricePercent and the account columns.
            ' Sales-and-purchase items fill the paired sales and purchase columns in the next
            ' block.
            If objItemRet.ORSalesPurchase.SalesOrPurchase IsNot Nothing Then
                If objItemRet.ORSalesPurchase.SalesOrPurchase.Desc IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[Desc]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.Desc.GetValue.ToString)
                End If

                If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice IsNot Nothing Then


                    If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.Price IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[Price]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.Price.GetValue.ToString)
                    End If

                    If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.PricePercent IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[PricePercent]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.PricePercent.GetValue.ToString)
                    End If
                End If

                If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.ListID IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[AccountListId]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.ListID.GetValue.ToString)
                    End If
                End If
                If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[AccountName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.FullName.GetValue.ToString)

                End If
            End If

            ' Income and expense accounts and the preferred vendor are stored as separate ListID
            ' and name columns, each only when returned.
            If objItemRet.ORSalesPurchase.SalesAndPurchase IsNot Nothing Then
                If objItemRet.ORSalesPurchase.SalesAndPurchase.SalesDesc IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesDesc]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue.ToString)
                End If
                If objItemRet.ORSalesPurchase.SalesAndPurchase.SalesPrice IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesPrice]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.SalesPrice.GetValue.ToString)
                End If
                If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.ListID IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[IncomeAccountListId]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.ListID.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[IncomeAccountName]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName.GetValue.ToString)
                    End If
                End If
                If objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseDesc IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[PurchaseDesc]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseDesc.GetValue.ToString)
                End If
                If objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[PurchaseCost]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.GetValue.ToString)
                End If
                If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.ListID IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[ExpenseAccountListId]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.ListID.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[ExpenseAccountName]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName.GetValue.ToString)
                    End If
                End If
                If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.ListID IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[PrefVendorListId]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.ListID.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.FullName IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[PrefVendorName]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.FullName.GetValue.ToString)
                    End If
                End If
            End If

            ' Example with FullName and TimeCreated present: the values part ends with
            ' True,'NONINVENTORY',@p4,@p5).
            mSQLCommand = mSQLCommand & mSQLValues & ")"

            Try
                CommandIW.CommandText = mSQLCommand

                CommandIW.ExecuteNonQuery()
            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' Error handling matches the service method, including its messages, so log
                ' entries from this method carry the same wording.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateServiceItem: Duplicate Item detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Items mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Item detected.")
                    Throw New ApplicationException("Duplicate Item detected")
                Else
                    writeOutToLog(ex, False, mSQLCommand)

                    Throw New ApplicationException("Err in UpdateServiceItem: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try

        Catch ex As ApplicationException
            Throw

        Catch ex As Exception
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateServiceItem: The update Item program failed so the Item List may be out of sync!" & vbNewLine _
                                      & ex.Message & vbNewLine & ex.StackTrace, ex)
        Finally
            ' Closes this item's own connection whatever happened above.
            cnIW.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Stores one inventory item with type INVENTORY. Inventory items carry their sales, purchase
    ''' and account references directly rather than through a sales-or-purchase choice. The method
    ''' adds COGS and asset accounts, reorder point, maximum, on-hand quantity, average cost and
    ''' order quantities.
    ''' </summary>
    Public Sub UpdateInventoryItem(objItemRet As QBFC13Lib.IItemInventoryRet)

        Dim mSQLCommand As String = ""
        Dim mSQLValues As String = ""
        Dim strActiveFileGUID As String = ""
        Dim cnIW As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim CommandIW As New VistaDB.Provider.VistaDBCommand
        Dim dtTimeStamp As String = Now.ToString()

        Try

            '' now save data to local DW  
            cnIW.Open()

            CommandIW.Connection = cnIW

            strActiveFileGUID = getActiveGuid()
            '' Check if this is existing in Database
            Dim mSQLQuery As String = "Delete from tblItems where [ItemListId] = @ItemListId and ActiveFileGUID = @ActiveFileGUID"

            CommandIW.CommandText = mSQLQuery
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.ExecuteNonQuery()
            ' Cleared for the same numbering reason as in the other item methods; the first
            ' optional value is again @p4.
            CommandIW.Parameters.Clear()



            mSQLCommand = "Insert into tblItems ([ItemListId],[ActiveFileGUID],[EditSequence],[ItemName],[IsActive],[ItemType]"
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.Parameters.AddWithValue("@EditSequence", objItemRet.EditSequence.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ItemName", objItemRet.Name.GetValue().ToString)
            mSQLValues = ") values (@ItemListId,@ActiveFileGUID,@EditSequence,@ItemName," & _
                objItemRet.IsActive.GetValue() & ",'INVENTORY'"

            If objItemRet.FullName IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ItemFullName]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.FullName.GetValue().ToString)
            End If


            If objItemRet.TimeCreated IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeCreated]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeCreated.GetValue().ToString)
            End If

            If objItemRet.TimeModified IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeModified]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeModified.GetValue().ToString)
            End If
            If objItemRet.BarCodeValue IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[BarCodeValue]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.BarCodeValue.GetValue().ToString)
            End If

            If objItemRet.ClassRef IsNot Nothing Then
                If objItemRet.ClassRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ClassRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.FullName.GetValue().ToString)
                End If
            End If


            If objItemRet.ParentRef IsNot Nothing Then
                If objItemRet.ParentRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ParentRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.FullName.GetValue().ToString)
                End If
            End If

            If objItemRet.UnitOfMeasureSetRef IsNot Nothing Then
                If objItemRet.UnitOfMeasureSetRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[UOMSetListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.UnitOfMeasureSetRef.ListID.GetValue().ToString)
                End If

                If objItemRet.UnitOfMeasureSetRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[UOMName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.UnitOfMeasureSetRef.FullName.GetValue().ToString)
                End If
            End If

            If objItemRet.SalesTaxCodeRef IsNot Nothing Then
                If objItemRet.SalesTaxCodeRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.ListID.GetValue().ToString)
                End If

                If objItemRet.SalesTaxCodeRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.FullName.GetValue().ToString)
                End If
            End If


            ' Read straight from the item, because inventory items have no sales-or-purchase
            ' alternative to check.
            If objItemRet.SalesDesc IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[SalesDesc]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesDesc.GetValue().ToString)
            End If

            If objItemRet.SalesPrice IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[SalesPrice]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesPrice.GetValue().ToString)
            End If
            If objItemRet.IncomeAccountRef IsNot Nothing Then
                If objItemRet.IncomeAccountRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[IncomeAccountListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.IncomeAccountRef.ListID.GetValue().ToString)
                End If
                If objItemRet.IncomeAccountRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[IncomeAccountName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.IncomeAccountRef.FullName.GetValue().ToString)
                End If
            End If
            ' Cost-of-goods and asset accounts are written only for inventory items.
            If objItemRet.COGSAccountRef IsNot Nothing Then
                If objItemRet.COGSAccountRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[COGSAccountListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.COGSAccountRef.ListID.GetValue().ToString)
                End If

                If objItemRet.COGSAccountRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[COGSAccountName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.COGSAccountRef.FullName.GetValue().ToString)
                End If

            End If
            If objItemRet.PrefVendorRef IsNot Nothing Then
                If objItemRet.PrefVendorRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[PrefVendorListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.PrefVendorRef.ListID.GetValue().ToString)
                End If

                If objItemRet.PrefVendorRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[PrefVendorName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.PrefVendorRef.FullName.GetValue().ToString)
                End If
            End If
            If objItemRet.AssetAccountRef IsNot Nothing Then
                If objItemRet.AssetAccountRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[AssetAccountListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.AssetAccountRef.ListID.GetValue().ToString)
                End If

                If objItemRet.AssetAccountRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[AssetAccountName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.AssetAccountRef.FullName.GetValue().ToString)
                End If
            End If


            If objItemRet.PurchaseDesc IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[PurchaseDesc]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.PurchaseDesc.GetValue().ToString)
            End If
            If objItemRet.PurchaseCost IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[PurchaseCost]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.PurchaseCost.GetValue().ToString)
            End If

            ' Quantities and costs are stored as text produced by ToString, so the stored values
            ' follow the current culture's number format.
            If objItemRet.ReorderPoint IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ReorderPoint]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ReorderPoint.GetValue().ToString)
            End If
            If objItemRet.Max IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[Max]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.Max.GetValue().ToString)
            End If

            ' This is the item-level figure; per-site quantities are stored separately in
            ' tblItemInventory by UpdateItemInventoryRecord.
            If objItemRet.QuantityOnHand IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityOnHand]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.QuantityOnHand.GetValue().ToString)
            End If

            If objItemRet.AverageCost IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[AverageCost]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.AverageCost.GetValue().ToString)
            End If
            If objItemRet.QuantityOnOrder IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityOnOrder]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.QuantityOnOrder.GetValue().ToString)
            End If
            If objItemRet.QuantityOnSalesOrder IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityOnSalesOrder]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.QuantityOnSalesOrder.GetValue().ToString)
            End If
            If objItemRet.Sublevel IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[SubLevel]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.Sublevel.GetValue().ToString)
            End If

            If objItemRet.ManufacturerPartNumber IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ManufacturerPartNumber]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ManufacturerPartNumber.GetValue().ToString)
            End If
            If objItemRet.ExternalGUID IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ExternalGUID]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ExternalGUID.GetValue().ToString)
            End If

            ' The values list must end with the same number of entries as the column list, which
            ' the paired appends above keep true.
            mSQLCommand = mSQLCommand & mSQLValues & ")"

            Try
                CommandIW.CommandText = mSQLCommand

                CommandIW.ExecuteNonQuery()
            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' Same handling as the other item methods, with the same message wording.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateServiceItem: Duplicate Item detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Items mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Item detected.")
                    Throw New ApplicationException("Duplicate Item detected")
                Else
                    writeOutToLog(ex, False, mSQLCommand)

                    Throw New ApplicationException("Err in UpdateServiceItem: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try

        Catch ex As ApplicationException
            Throw

        Catch ex As Exception
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateServiceItem: The update Item program failed so the Item List may be out of sync!" & vbNewLine _
                                      & ex.Message & vbNewLine & ex.StackTrace, ex)
        Finally
            cnIW.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Stores one sales-tax item with type SALESTAX. This method writes no full name, parent, unit
    ''' or price columns; the row holds the common fields plus TaxRate and the tax vendor reference.
    ''' </summary>
    Public Sub UpdateSalesTaxItem(objItemRet As QBFC13Lib.IItemSalesTaxRet)

        Dim mSQLCommand As String = ""
        Dim mSQLValues As String = ""
        Dim strActiveFileGUID As String = ""
        Dim cnIW As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim CommandIW As New VistaDB.Provider.VistaDBCommand
        Dim dtTimeStamp As String = Now.ToString()

        Try

            '' now save data to local DW  
            cnIW.Open()

            CommandIW.Connection = cnIW

            strActiveFileGUID = getActiveGuid()
            '' Check if this is existing in Database
            Dim mSQLQuery As String = "Delete from tblItems where [ItemListId] = @ItemListId and ActiveFileGUID = @ActiveFileGUID"

            CommandIW.CommandText = mSQLQuery
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.ExecuteNonQuery()
            ' The numbering of optional parameters again restarts at @p4 after this Clear.
            CommandIW.Parameters.Clear()



            mSQLCommand = "Insert into tblItems ([ItemListId],[ActiveFileGUID],[EditSequence],[ItemName],[IsActive],[ItemType]"
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.Parameters.AddWithValue("@EditSequence", objItemRet.EditSequence.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ItemName", objItemRet.Name.GetValue().ToString)
            mSQLValues = ") values (@ItemListId,@ActiveFileGUID,@EditSequence,@ItemName," & _
                objItemRet.IsActive.GetValue() & ",'SALESTAX'"


            If objItemRet.TimeCreated IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeCreated]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeCreated.GetValue().ToString)
            End If

            If objItemRet.TimeModified IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeModified]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeModified.GetValue().ToString)
            End If
            If objItemRet.BarCodeValue IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[BarCodeValue]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.BarCodeValue.GetValue().ToString)
            End If

            If objItemRet.ClassRef IsNot Nothing Then
                If objItemRet.ClassRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ClassRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.FullName.GetValue().ToString)
                End If
            End If
            ' The rate is stored as text produced by ToString, in the same way as the other
            ' numeric fields.
            If objItemRet.TaxRate IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TaxRate]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TaxRate.GetValue().ToString)
            End If
            ' The tax vendor is stored as its ListID and name, each only when returned.
            If objItemRet.TaxVendorRef IsNot Nothing Then
                If objItemRet.TaxVendorRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[TaxVendorListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TaxVendorRef.ListID.GetValue().ToString)
                End If

                If objItemRet.TaxVendorRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[TaxVendorName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TaxVendorRef.FullName.GetValue().ToString)
                End If
            End If

            ' With no optional fields present, the statement ends right after the SALESTAX
            ' literal.
            mSQLCommand = mSQLCommand & mSQLValues & ")"

            Try
                CommandIW.CommandText = mSQLCommand

                CommandIW.ExecuteNonQuery()
            Catch ex As VistaDB.Diagnostic.VistaDBException
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateServiceItem: Duplicate Item detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Items mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Item detected.")
                    Throw New ApplicationException("Duplicate Item detected")
                Else
                    writeOutToLog(ex, False, mSQLCommand)

                    Throw New ApplicationException("Err in UpdateServiceItem: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try

        Catch ex As ApplicationException
            Throw

        Catch ex As Exception
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateServiceItem: The update Item program failed so the Item List may be out of sync!" & vbNewLine _
                                      & ex.Message & vbNewLine & ex.StackTrace, ex)
        Finally
            cnIW.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Stores one other-charge item with type OTHER. It uses the same sales-or-purchase branches as
    ''' the service item and adds SpecialItemType.
    ''' </summary>
    Public Sub UpdateOtherChargeItem(objItemRet As QBFC13Lib.IItemOtherChargeRet)

        Dim mSQLCommand As String = ""
        Dim mSQLValues As String = ""
        Dim strActiveFileGUID As String = ""
        Dim cnIW As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim CommandIW As New VistaDB.Provider.VistaDBCommand
        Dim dtTimeStamp As String = Now.ToString()

        Try

            '' now save data to local DW  
            cnIW.Open()

            CommandIW.Connection = cnIW

            strActiveFileGUID = getActiveGuid()
            '' Check if this is existing in Database
            Dim mSQLQuery As String = "Delete from tblItems where [ItemListId] = @ItemListId and ActiveFileGUID = @ActiveFileGUID"

            CommandIW.CommandText = mSQLQuery
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.ExecuteNonQuery()
            CommandIW.Parameters.Clear()



            ' Same six leading columns as the other kinds, so all of them share one table layout.
            mSQLCommand = "Insert into tblItems ([ItemListId],[ActiveFileGUID],[EditSequence],[ItemName],[IsActive],[ItemType]"
            CommandIW.Parameters.AddWithValue("@ItemListId", objItemRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.Parameters.AddWithValue("@EditSequence", objItemRet.EditSequence.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ItemName", objItemRet.Name.GetValue().ToString)
            mSQLValues = ") values (@ItemListId,@ActiveFileGUID,@EditSequence,@ItemName," & _
                objItemRet.IsActive.GetValue() & ",'OTHER'"

            If objItemRet.FullName IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ItemFullName]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.FullName.GetValue().ToString)
            End If


            If objItemRet.TimeCreated IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeCreated]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeCreated.GetValue().ToString)
            End If

            If objItemRet.TimeModified IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeModified]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.TimeModified.GetValue().ToString)
            End If
            If objItemRet.BarCodeValue IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[BarCodeValue]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.BarCodeValue.GetValue().ToString)
            End If

            If objItemRet.ClassRef IsNot Nothing Then
                If objItemRet.ClassRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ClassRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ClassName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ClassRef.FullName.GetValue().ToString)
                End If
            End If


            If objItemRet.ParentRef IsNot Nothing Then
                If objItemRet.ParentRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.ListID.GetValue().ToString)
                End If

                If objItemRet.ParentRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[ParentName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ParentRef.FullName.GetValue().ToString)
                End If
            End If
            If objItemRet.Sublevel IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[Sublevel]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.Sublevel.GetValue().ToString)
            End If


            If objItemRet.SalesTaxCodeRef IsNot Nothing Then
                If objItemRet.SalesTaxCodeRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.ListID.GetValue().ToString)
                End If

                If objItemRet.SalesTaxCodeRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SalesTaxCodeName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SalesTaxCodeRef.FullName.GetValue().ToString)
                End If
            End If

            ' Without ORSalesPurchase, only the common fields and references above are stored.
            If objItemRet.ORSalesPurchase IsNot Nothing Then

                If objItemRet.ORSalesPurchase.SalesOrPurchase IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesOrPurchase.Desc IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[Desc]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.Desc.GetValue.ToString)
                    End If


                    If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice IsNot Nothing Then
                        If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.Price IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[Price]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.Price.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.PricePercent IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[PricePercent]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.ORPrice.PricePercent.GetValue.ToString)
                        End If

                        If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef IsNot Nothing Then
                            If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.ListID IsNot Nothing Then
                                mSQLCommand = mSQLCommand & ",[AccountListId]"
                                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.ListID.GetValue.ToString)
                            End If
                            If objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.FullName IsNot Nothing Then
                                mSQLCommand = mSQLCommand & ",[AccountName]"
                                mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesOrPurchase.AccountRef.FullName.GetValue.ToString)
                            End If
                        End If
                    End If
                End If


                If objItemRet.ORSalesPurchase.SalesAndPurchase IsNot Nothing Then
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.SalesDesc IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[SalesDesc]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.SalesDesc.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.SalesPrice IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[SalesPrice]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.SalesPrice.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef IsNot Nothing Then
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.ListID IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[IncomeAccountListId]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.ListID.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[IncomeAccountName]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.IncomeAccountRef.FullName.GetValue.ToString)
                        End If
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseDesc IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[PurchaseDesc]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseDesc.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[PurchaseCost]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PurchaseCost.GetValue.ToString)
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef IsNot Nothing Then
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.ListID IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[ExpenseAccountListId]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.ListID.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[ExpenseAccountName]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.ExpenseAccountRef.FullName.GetValue.ToString)
                        End If
                    End If
                    If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef IsNot Nothing Then
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.ListID IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[PrefVendorListId]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.ListID.GetValue.ToString)
                        End If
                        If objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.FullName IsNot Nothing Then
                            mSQLCommand = mSQLCommand & ",[PrefVendorName]"
                            mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.ORSalesPurchase.SalesAndPurchase.PrefVendorRef.FullName.GetValue.ToString)
                        End If
                    End If


                End If
                ' SpecialItemType is written only inside the ORSalesPurchase check, so it is
                ' skipped whenever that part is absent.
                If objItemRet.SpecialItemType IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[SpecialItemType]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, objItemRet.SpecialItemType.GetValue.ToString)
                End If
            End If


            ' Joins the column list and values list into one statement, as in the other item
            ' methods.
            mSQLCommand = mSQLCommand & mSQLValues & ")"

            Try
                CommandIW.CommandText = mSQLCommand

                CommandIW.ExecuteNonQuery()
            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' Same duplicate and SQL error handling as the other item methods.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateServiceItem: Duplicate Item detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Items mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Item detected.")
                    Throw New ApplicationException("Duplicate Item detected")
                Else
                    writeOutToLog(ex, False, mSQLCommand)

                    Throw New ApplicationException("Err in UpdateServiceItem: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try

        Catch ex As ApplicationException
            Throw

        Catch ex As Exception
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateServiceItem: The update Item program failed so the Item List may be out of sync!" & vbNewLine _
                                      & ex.Message & vbNewLine & ex.StackTrace, ex)
        Finally
            ' Closes this item's own connection on every path.
            cnIW.Close()
        End Try
    End Sub
#End Region
#Region "Items Inventory"
    ''' <summary>
    ''' Downloads item-site records page by page and stores each page in tblItemInventory through
    ''' ParseItemInventoryQueryRq. It uses the same iterator and total-count scheme as
    ''' UpdateListofItems. Status 1 ends the method as no data, and other non-zero statuses throw.
    ''' </summary>
    Public Sub UpdateItemInventory(Optional strModifiedFromdatetime As String = "")
        'Purpose: this procedure updates or inserts latest data with data returned from data QB
        'Remarks : SetRequestObject already encoded the xml

        Dim msgSetRequest_Que As QBFC13Lib.IMsgSetRequest

        Try
            msgSetRequest_Que = mQBFunctions.SetRequestObject(True, 13, 0)

            'AppendItemSitesQueryRq - <ItemSitesQueryRq>
            Dim ItemSites_Rq As QBFC13Lib.IItemSitesQuery
            ' No filter is set, so every item site is requested on each run.
            ItemSites_Rq = msgSetRequest_Que.AppendItemSitesQueryRq

            ' iterator support better for large number of items
            ItemSites_Rq.iterator.SetValue(QBFC13Lib.ENiterator.itStart)
            ' MaxReturned is set on the query itself here, whereas the item query sets it through
            ' its list filter.
            ItemSites_Rq.MaxReturned.SetValue(iterationNumber)
            Dim msgSetResponse_Query As QBFC13Lib.IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(msgSetRequest_Que)
            ' without the iterator support, if there are result

            Dim CurrentCount As Integer = 0
            Dim MaxCount As Integer = 0

' Continuation requests loop back here, and responseType is reset by its initializer on every
' pass.
goNextQBIterator:  ' With iterator support, if there are more result

            Dim responseType As QBFC13Lib.IResponse = Nothing

            If Not (mQBFunctions.CheckQBResponseForErrors(msgSetResponse_Query,
                                                          mQBFunctions.MyQuickBooksCountry,
                                                          responseType)) Then

                ' Status 0 matches neither case and goes on to the iterator check; status 1 is
                ' taken by the first case before the range case.
                Select Case responseType.StatusCode
                    Case 1  'No data found
                        mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                        Exit Sub
                    Case < 0, > 0
                        ' The message names UpdateListofItems, so errors from both downloads read
                        ' alike in the log.
                        Throw New Exception("Err in UpdateListofItems: QuickBooks has returned the following important error:" & vbNewLine _
            & vbNewLine & "StatusCode: " & responseType.StatusCode & vbNewLine _
            & vbNewLine & "StatusMessage: " & responseType.StatusMessage.Replace("""""", "<empty>") _
           & vbNewLine & vbNewLine & "StatusSeverity: " & responseType.StatusSeverity)
                End Select
            Else
                'Process the response list
                Try
                    ' Only a reply whose type value is 1483 is parsed. Other types add nothing,
                    ' but the iterator is still consulted.
                    If responseType.Type.GetValue = 1483 Then
                        Dim respType = TryCast(responseType.Detail, QBFC13Lib.IItemSitesRetList)
                        If MaxCount = 0 Then
                            If respType.Count < iterationNumber Then
                                MaxCount = respType.Count
                            Else
                                ' Same estimate as for items; for example, page size 50 with 120
                                ' sites gives 50 + 70 = 120.
                                MaxCount = responseType.iteratorRemainingCount + iterationNumber
                            End If
                        End If
                        ParseItemInventoryQueryRq(respType, CurrentCount, MaxCount, True)
                        ' Support for iteration 
                        CurrentCount = CurrentCount + respType.Count
                    End If
                Catch ex As Exception
                    ' Logged here and again by the outer Catch before the exception leaves the
                    ' method.
                    Call writeOutToLog(ex)
                    Throw

                End Try
            End If


            ' Continues while sites remain and cancel has not been pressed, resending the same
            ' request set with the iterator ID.
            If responseType.iteratorRemainingCount > 0 AndAlso Not mMultistepStatus.getIsCanceled Then
                'Send request again until iteratorRemainingCount = 0
                ItemSites_Rq.iteratorID.SetValue(responseType.iteratorID)
                ItemSites_Rq.iterator.SetValue(QBFC13Lib.ENiterator.itContinue)
                msgSetResponse_Query = mQBFunctions.QBConnection.DoRequests(msgSetRequest_Que)
                GoTo goNextQBIterator
            End If
        Catch ex As Exception
            Call writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbNewLine & ex.StackTrace, TraceEventType.Error)
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Stores one page of item-site records, one UpdateItemInventoryRecord call each, while moving
    ''' the shared progress bar. It stops early on cancel and lets errors propagate to end the
    ''' download.
    ''' </summary>
    Private Sub ParseItemInventoryQueryRq(objItemList As QBFC13Lib.IItemSitesRetList,
                                          iteratorCnt As Integer, maxCnt As Integer,
                                          IsAcctActive As Boolean)

        Dim ssUpdt As New frmStatus
        Dim cnIW As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)

        ' Turns the count into the last zero-based index for the progress maximum; for example,
        ' 120 sites give a maximum of 119, and zero stays zero.
        If maxCnt > 0 Then maxCnt = maxCnt - 1

        Try
            cnIW.Open()
            'Updates via QBFC
            mMultistepStatus.MyProgressBar.Minimum = 0

            mMultistepStatus.CurrentRecordNumber.Text = iteratorCnt

            mMultistepStatus.MyProgressBar.Maximum = maxCnt
            mMultistepStatus.lblMaximumRecord.Text = maxCnt
            ' Value starts at the number of records handled on earlier pages.
            mMultistepStatus.MyProgressBar.Value = iteratorCnt
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting Inventory..."
            mMultistepStatus.Refresh()

            For i = 0 To objItemList.Count - 1
                Dim itemSiteRet As QBFC13Lib.IItemSitesRet = objItemList.GetAt(i)

                'Insert or Update the values
                'Tables : tblItemInventory
                UpdateItemInventoryRecord(itemSiteRet)


                mMultistepStatus.MyProgressBar.PerformStep()
                ' Shows the zero-based index within the whole list, matching the reduced maximum.
                mMultistepStatus.CurrentRecordNumber.Text = i + iteratorCnt
                mMultistepStatus.Refresh()

                System.Windows.Forms.Application.DoEvents()
                ' Checked after each record so cancel takes effect in the middle of a page;
                ' UpdateItemInventory then sends no further request.
                If mMultistepStatus.getIsCanceled = True Then
                    setIsCanceled(True)
                    Exit Sub
                End If

            Next

            cnIW.Close()
        Catch ex As ApplicationException
            writeOutToLog(ex, True)
            Throw

        Catch ex As Exception
            writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbNewLine & ex.StackTrace, TraceEventType.Error)
            Throw
        Finally
            ' Closing again is allowed by the connection, and it guarantees closure when an
            ' exception skipped the Close in the Try.
            cnIW.Close()
            ssUpdt.Close()
            ssUpdt.Dispose()

        End Try

    End Sub


    ''' <summary>
    ''' Replaces the tblItemInventory row for one item-site record. It deletes the row with the same
    ''' ListID for the active file, then inserts ListID, GUID and EditSequence plus each returned
    ''' field. The item reference is stored as assembly or inventory columns, depending on which one
    ''' the site refers to.
    ''' </summary>
    Public Sub UpdateItemInventoryRecord(ItemSitesRet As QBFC13Lib.IItemSitesRet)
        ' insert into [tblItemInventory]
        Dim mSQLCommand As String = ""
        Dim mSQLValues As String = ""
        Dim strActiveFileGUID As String = ""
        Dim cnIW As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim CommandIW As New VistaDB.Provider.VistaDBCommand
        Dim dtTimeStamp As String = Now.ToString()


        Try
            '' now save data to local DW  
            cnIW.Open()

            CommandIW.Connection = cnIW

            ' The same active-file scoping as tblItems keeps sites from different company files
            ' apart.
            strActiveFileGUID = getActiveGuid()

            '' Check if this is existing in Database

            Dim mSQLQuery As String = "Delete from tblItemInventory where [ItemListId] = @ItemListId and ActiveFileGUID = @ActiveFileGUID"

            CommandIW.CommandText = mSQLQuery
            CommandIW.Parameters.AddWithValue("@ItemListId", ItemSitesRet.ListID.GetValue().ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.ExecuteNonQuery()
            ' Cleared so that only the insert's three named parameters are counted, and the first
            ' optional value becomes @p3.
            CommandIW.Parameters.Clear()

            mSQLCommand = "Insert into tblItemInventory ([ItemListId],[ActiveFileGUID],[EditSequence]"
            CommandIW.Parameters.AddWithValue("@ItemListId", ItemSitesRet.ListID.GetValue.ToString)
            CommandIW.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)
            CommandIW.Parameters.AddWithValue("@EditSequence", ItemSitesRet.EditSequence.GetValue().ToString)
            ' Unlike the item tables, there is no type or IsActive literal; every value after the
            ' first three comes from AppendParameter.
            mSQLValues = ") values (@ItemListId,@ActiveFileGUID,@EditSequence"

            If ItemSitesRet.TimeCreated IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeCreated]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.TimeCreated.GetValue().ToString)
            End If
            If ItemSitesRet.TimeModified IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[TimeModified]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.TimeModified.GetValue().ToString)
            End If
            ' ORItemAssemblyORInventory holds either an assembly reference or an inventory
            ' reference. Each is checked, so only the one present fills its pair of columns.
            If ItemSitesRet.ORItemAssemblyORInventory IsNot Nothing Then
                If ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef IsNot Nothing AndAlso
                    ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef IsNot Nothing Then
                    If ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef.ListID IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[ItemInventoryAssemblyRefListId]"
                        ' Values passed without ToString are converted to String implicitly to fit
                        ' AppendParameter's parameter type.
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef.ListID.GetValue)
                    End If

                    If ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef.FullName IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[ItemInventoryAssemblyRefFullName]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryAssemblyRef.FullName.GetValue)
                    End If
                End If
                If ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef IsNot Nothing AndAlso
                    ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef IsNot Nothing Then
                    If ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef.ListID IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[ItemInventoryRefListid]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef.ListID.GetValue)
                    End If

                    If ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef.FullName IsNot Nothing Then
                        mSQLCommand = mSQLCommand & ",[ItemInventoryRefFullName]"
                        mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.ORItemAssemblyORInventory.ItemInventoryRef.FullName.GetValue)
                    End If
                End If
            End If
            ' Site and site location are each stored as a ListID and a full name, only when
            ' returned.
            If ItemSitesRet.InventorySiteRef IsNot Nothing Then
                If ItemSitesRet.InventorySiteRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[InventorySiteListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.InventorySiteRef.ListID.GetValue)
                End If

                If ItemSitesRet.InventorySiteRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[InventorySiteFullName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.InventorySiteRef.FullName.GetValue)
                End If
            End If
            If ItemSitesRet.InventorySiteLocationRef IsNot Nothing Then
                If ItemSitesRet.InventorySiteLocationRef.ListID IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[InventorySiteLocationsListId]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.InventorySiteLocationRef.ListID.GetValue)
                End If

                If ItemSitesRet.InventorySiteLocationRef.FullName IsNot Nothing Then
                    mSQLCommand = mSQLCommand & ",[InventorySiteLocationFullName]"
                    mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.InventorySiteLocationRef.FullName.GetValue)
                End If
            End If
            If ItemSitesRet.ReorderLevel IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[ReorderLevel]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.ReorderLevel.GetValue)
            End If
            ' The pending and order quantities below are per site, stored as text from ToString.
            If ItemSitesRet.QuantityOnHand IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityOnHand]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.QuantityOnHand.GetValue().ToString)
            End If
            If ItemSitesRet.QuantityOnPurchaseOrders IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityOnPurchaseOrders]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.QuantityOnPurchaseOrders.GetValue().ToString)
            End If
            If ItemSitesRet.QuantityOnSalesOrders IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityOnSalesOrders]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.QuantityOnSalesOrders.GetValue().ToString)
            End If
            If ItemSitesRet.QuantityToBeBuiltByPendingBuildTxns IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityToBeBuiltByPendingBuildTxns]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.QuantityToBeBuiltByPendingBuildTxns.GetValue().ToString)
            End If
            If ItemSitesRet.QuantityRequiredByPendingBuildTxns IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityRequiredByPendingBuildTxns]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.QuantityRequiredByPendingBuildTxns.GetValue().ToString)
            End If
            If ItemSitesRet.QuantityOnPendingTransfers IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[QuantityOnPendingTransfers]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.QuantityOnPendingTransfers.GetValue().ToString)
            End If


            'Assembly specific. This property is not supported in OSR QBFC
            If ItemSitesRet.AssemblyBuildPoint IsNot Nothing Then
                mSQLCommand = mSQLCommand & ",[AssemblyBuildPoint]"
                mSQLValues = AppendParameter(CommandIW, mSQLValues, ItemSitesRet.AssemblyBuildPoint.GetValue)
            End If

            ' Example with only TimeCreated present: values
            ' (@ItemListId,@ActiveFileGUID,@EditSequence,@p3).
            mSQLCommand = mSQLCommand & mSQLValues & ")"

            Try
                CommandIW.CommandText = mSQLCommand

                CommandIW.ExecuteNonQuery()
            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' Error 250 is reported as a duplicate, as in the item methods, but with this
                ' method's name in the message.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateItemInventoryRecord: Duplicate Item detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Items mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Item detected.")
                    Throw New ApplicationException("Duplicate Item detected")
                Else
                    writeOutToLog(ex, False, mSQLCommand)
                    Throw New ApplicationException(
                        "Err in UpdateItemInventoryRecord: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try

        Catch ex As ApplicationException
            Throw

        Catch ex As Exception
            writeOutToLog(ex)

            ' Wrapped with the original as inner exception, so the parse loop and
            ' UpdateItemInventory log it and stop.
            Throw New ApplicationException("Err in UpdateItemInventoryRecord: The update Item program failed so the Item List may be out of sync!" & vbNewLine _
                                      & ex.Message & vbNewLine & ex.StackTrace, ex)

        Finally
            cnIW.Close()
        End Try


    End Sub

    Private Shared Function AppendParameter(ByVal cmd As VistaDB.Provider.VistaDBCommand, ByVal strValues As String, ByVal strValue As String) As String
        Dim strName As String = "@p" & cmd.Parameters.Count.ToString()
        cmd.Parameters.AddWithValue(strName, strValue)
        Return strValues & "," & strName
    End Function

#End Region
End Class
