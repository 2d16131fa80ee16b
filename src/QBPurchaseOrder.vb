Imports System.IO
Imports QBFC13Lib
Imports VistaDB.Provider
Imports VistaDB.Diagnostic
Imports System.Data.SqlClient

''' <summary>
''' Pulls purchase orders from QuickBooks through QBFC and rewrites them into two tables,
''' tblPurchaseOrders and tblPurchaseOrderDetails, in the VistaDB file named by
''' My.Settings.dsTmpFile. To use it, construct it with a QBFunctions whose QBConnection is already
''' usable, then call SyncPurchaseOrders. For each returned order, that method calls
''' InsertPOHeaderToLocal and then InsertPODetailToLocal. The two insert methods are public and can
''' be called alone with any IPurchaseOrderRet, but they only add rows. Clearing the tables happens
''' only in SyncPurchaseOrders.
''' </summary>
Public Class QBPurchaseOrder

    ''' <summary>
    ''' Set from lQBFunctions.QBConnection in the constructor. SyncPurchaseOrders sends its request
    ''' through mQBFunctions.QBConnection directly, so both refer to whatever connection the
    ''' QBFunctions instance holds.
    ''' </summary>
    Private mQBSession As QBFC13Lib.QBSessionManager
    Private mQBFunctions As QBFunctions
    Private mQBVendors As QBVendors
    ''' <summary>
    ''' The caller's multi-step status form. It is handed on to QBVendors and drives the progress
    ''' bar, the record counter and the cancel check in SyncPurchaseOrders, so it must stay open for
    ''' the whole sync.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus
    ''' <summary>
    ''' Exposed only through setIsCanceled and getIsCanceled. The sync loop polls the status form's
    ''' getIsCanceled instead, so setting this flag does not by itself stop SyncPurchaseOrders.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Starts True and is changed only through setIsDataOK. Nothing else in this class reads or
    ''' writes it.
    ''' </summary>
    Private IsDataOK As Boolean = True


    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub

    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function

    Public Sub setIsDataOK(ByVal d As Boolean)
        IsDataOK = d
    End Sub

    Public Function getIsDataOK() As Boolean
        Return IsDataOK
    End Function

    ''' <summary>
    ''' Both parameters are ByRef, but neither is reassigned here. The constructor only keeps
    ''' references, so the caller's QBFunctions and status form are shared with this object and with
    ''' the QBVendors instance it creates.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        'save a reference of the caller's QB session manager so that we can use it later.
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus
        ' A vendor helper built on the same QuickBooks functions and status form.
        ' InsertPOHeaderToLocal uses it to fetch each order's vendor record by ListID and read the
        ' vendor's email address.
        mQBVendors = New QBVendors(mQBFunctions, mMultistepStatus)

    End Sub

    ''' <summary>
    ''' A Shared ReadOnly field, so its initializer runs once when the class is first used and every
    ''' instance sees the same DDA object. A failure inside OpenDDA would surface as a
    ''' type-initialization error on first use of the class.
    ''' </summary>
    Private Shared ReadOnly DDA As VistaDB.DDA.IVistaDBDDA = VistaDB.DDA.VistaDBEngine.Connections.OpenDDA()

    ''' <summary>
    ''' Runs one QuickBooks purchase-order query with line items, then empties both local tables and
    ''' inserts a header row and detail rows for each returned order. An empty argument means no
    ''' date filter, so every purchase order is fetched. Otherwise the string must parse with
    ''' DateTime.Parse. A bad string throws, and the outer Catch turns that into a message box and
    ''' an ApplicationException.
    ''' </summary>
    Public Sub SyncPurchaseOrders(Optional ByVal strModifiedFromdatetime As String = "")
        Try
            ' This separate status window is set to a 0..0 range because the record count is not
            ' known before the query returns. Real progress is shown on mMultistepStatus once the
            ' response arrives.
            Dim s As New frmStatus
            s.MyProgressBar.Minimum = 0
            s.MyProgressBar.Maximum = 0
            s.lblMaximumRecord.Text = 0
            s.lblDataType.Text = "Extracting Purchase orders from QuickBooks... "
            s.Show()

            Dim requestMsgSet As QBFC13Lib.IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
            ' The message set holds exactly one query. Its single response is what
            ' CheckQBResponseForErrors hands back through response and what the loop later reads
            ' as a purchase-order list.
            Dim PurchaseOrderQueryRq As QBFC13Lib.IPurchaseOrderQuery = requestMsgSet.AppendPurchaseOrderQueryRq()

            ' Only a non-empty string adds a modified-date filter. For example, with a value one
            ' week back, only orders changed since then come back. Because both tables are cleared
            ' before inserting, the local copy then holds only those recent orders, not the full
            ' set.
            If Not strModifiedFromdatetime = "" Then
                PurchaseOrderQueryRq.ORTxnQuery.TxnFilter.ORDateRangeFilter.ModifiedDateRangeFilter.FromModifiedDate.SetValue(
                DateTime.Parse(strModifiedFromdatetime))
            End If
            ' Detail rows depend on this flag. Without line items in the response,
            ' ORPurchaseOrderLineRetList is not populated, and InsertPODetailToLocal has no lines
            ' to write.
            PurchaseOrderQueryRq.IncludeLineItems.SetValue(True)
            'we need to extract the group lines out for this report so that we also get the detail for them
            WriteXMLtoLogDirectory(requestMsgSet.ToXMLString(), "msgset_REQUEST.xml")

            ' This is the one round trip to QuickBooks. Both the request and the response XML are
            ' written to the log directory around it, so a failing sync can be compared against
            ' what was actually sent and received.
            Dim responseMsgSet As QBFC13Lib.IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(requestMsgSet)
            WriteXMLtoLogDirectory(responseMsgSet.ToXMLString(), "msgset_response.xml")
            ' Stays Nothing until CheckQBResponseForErrors is called. Both branches below
            ' dereference response, so they rely on that call assigning it.
            Dim response As QBFC13Lib.IResponse = Nothing

            ' A False result sends control to the status-code check. A True result goes straight
            ' to loading response.Detail into the local tables.
            If Not QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, response) Then
                Dim statusCode As Integer = response.StatusCode
                Dim statusMessage As String = response.StatusMessage
                Dim statusSeverity As String = response.StatusSeverity
                ' StatusCode 1 marks the step complete with "NO DATA!" and leaves the existing
                ' table contents untouched, because the deletes are only in the other branch.
                ' StatusCode 0 does nothing. Any other code builds and throws an exception
                ' carrying the code, message and severity.
                Select Case statusCode
                    Case Is = 1
                        mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                    Case Is = 0
                    Case Else
                        Dim ex As Exception
                        ' The message lists code, message and severity separated by blank lines.
                        ' Replace swaps each pair of double-quote characters in the status message
                        ' for "<empty>". For example, Name "" becomes Name <empty>.
                        ex = New Exception(("Err in ExportPurchaseOrders: QuickBooks has returned the following important error:" &
                                (vbNewLine & (vbNewLine &
                                 ("StatusCode: " & (statusCode &
                                  (vbNewLine & (vbNewLine &
                                   ("StatusMessage: " & (statusMessage.Replace("""""", "<empty>") &
                                    (vbNewLine & (vbNewLine &
                                     ("StatusSeverity: " & statusSeverity)))))))))))))

                        ' Thrown inside the outer Try, so it lands in the outer Catch. There the
                        ' user sees a warning box, and the caller receives a new
                        ' ApplicationException whose text includes this message.
                        Throw ex
                End Select
            Else
                Try

                    ' The deletes run only after a successful response, so a failed query leaves
                    ' the old data in place. Once they run, a later failure or a cancel leaves the
                    ' tables partly filled.
                    ExecuteSqlinTempDB("Delete from tblPurchaseOrders")
                    ExecuteSqlinTempDB("Delete from tblPurchaseOrderDetails")

                    ' Detail is cast to IPurchaseOrderRetList. Its Count drives both the loop and
                    ' the progress bar.
                    Dim PurchaseOrderRetList As IPurchaseOrderRetList = response.Detail

                    mMultistepStatus.MyProgressBar.Minimum = 0
                    ' The bar maximum equals the number of orders, and it advances by one per
                    ' order. For example, with 5 orders it runs from 0 to 5 in steps of 1, whether
                    ' or not each entry was Nothing.
                    mMultistepStatus.MyProgressBar.Maximum = PurchaseOrderRetList.Count
                    mMultistepStatus.lblMaximumRecord.Text = PurchaseOrderRetList.Count
                    mMultistepStatus.MyProgressBar.Value = 0
                    mMultistepStatus.MyProgressBar.Step = 1
                    mMultistepStatus.lblDataType.Text = "Evaluating QBpurchase orders..."

                    Dim i As Integer
                    For i = 0 To PurchaseOrderRetList.Count - 1
                        Dim objPurchaseOrderRet As IPurchaseOrderRet

                        objPurchaseOrderRet = PurchaseOrderRetList.GetAt(i)
                        ' A Nothing entry is skipped without inserting anything. The progress step
                        ' and cancel check below still run, so the bar always reaches Count.
                        If Not objPurchaseOrderRet Is Nothing Then
                            ' Header comes before detail, and each call opens and closes its own
                            ' VistaDB connection. If the header insert throws, for example on a
                            ' duplicate, the detail insert for that order never runs and the loop
                            ' stops.
                            Call InsertPOHeaderToLocal(objPurchaseOrderRet)
                            Call InsertPODetailToLocal(objPurchaseOrderRet)
                        End If
                        mMultistepStatus.MyProgressBar.PerformStep()
                        ' Shows the zero-based index. After the first order the label reads 0, and
                        ' after the fifth it reads 4, while the bar is at 5.
                        mMultistepStatus.CurrentRecordNumber.Text = i
                        mMultistepStatus.Refresh()
                        ' Pumps the message queue so the status form repaints and a cancel click
                        ' can set its flag. Without it the cancel check on the next line could
                        ' never see a change during the loop.
                        Application.DoEvents()
                        ' Leaving here returns normally. The rows inserted so far stay in the
                        ' tables, and the remaining orders are not written.
                        If mMultistepStatus.getIsCanceled = True Then Exit Sub
                        objPurchaseOrderRet = Nothing
                    Next
                Catch ex As Exception
                    ' Logs the original exception before wrapping it. The outer Catch then shows
                    ' only the wrapper's text, "Error in Sync Purchase orders", so the log is
                    ' where the real cause is recorded.
                    writeOutToLog(ex, True)
                    Throw New ApplicationException("Error in Sync Purchase orders",
                                                   ex)

                End Try
            End If

        Catch ex As Exception
            ' The message box appears before the rethrow, so the user is told even if the caller
            ' also handles the ApplicationException.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Throw New ApplicationException("Failure in Export. Exact message is" & vbNewLine & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Builds one INSERT statement for tblPurchaseOrders from whichever fields the order carries,
    ''' then executes it on a fresh connection. Missing ship-to, vendor-address, ship-method and
    ''' inventory-site data does not stop the insert. Instead it is noted in strErrMsg and stored in
    ''' the ErrMsg column.
    ''' </summary>
    Public Sub InsertPOHeaderToLocal(objPurchaseOrderRet As IPurchaseOrderRet)
        'Insert a PurchaseOrder record into a database

        'Connect to a datasource
        Dim strFields As String = ""
        Dim strValue As String = ""
        Dim strErrMsg As String = ""
        ' One connection per header insert. It is opened in the Try and closed in the Finally, so
        ' it is released on success, on the Exit Try and on every exception path.
        Dim objvistadbconnection As New VistaDBConnection(My.Settings.dsTmpFile)
        Dim objPOCommand As New VistaDBCommand
        Dim strSQL As String

        Dim dateString As String = Now.ToString

        Try

            objvistadbconnection.Open()
            objPOCommand.Connection = objvistadbconnection

            ' strFields and strValue grow in step: each column added to the field list must be
            ' followed by exactly one value, in the same order, or the counts in the final INSERT
            ' will not match. The field list deliberately has no closing parenthesis, because
            ' strValue begins with ") values (".
            strFields = "Insert into tblPurchaseOrders ([TxnId],[EditSequence]"
            ' TxnID and EditSequence are read without a Nothing check, so every order is expected
            ' to carry both. They are the only values joined with a plain comma here. Later values
            ' go through fAppendString, whose result is assigned back to strValue.
            strValue = ") values (" & Q(objPurchaseOrderRet.TxnID.GetValue.ToString) & "," & Q(objPurchaseOrderRet.EditSequence.GetValue.ToString)
            If objPurchaseOrderRet.TimeCreated IsNot Nothing Then
                strFields &= ",[TimeCreated]"

                strValue = fAppendString(strValue, objPurchaseOrderRet.TimeCreated.GetValue.ToString)
            End If
            If objPurchaseOrderRet.TimeModified IsNot Nothing Then
                strFields &= ",[TimeModified]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.TimeModified.GetValue.ToString)

            End If
            If objPurchaseOrderRet.TxnNumber IsNot Nothing Then
                strFields &= ",[TxnNumber]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.TxnNumber.GetValue.ToString)

            End If
            If objPurchaseOrderRet.VendorRef IsNot Nothing Then

                ' One vendor lookup per order that has a vendor. The vendor's email is not part of
                ' the purchase order, so it is fetched from the vendor record by ListID.
                Dim VendorRet As IVendorRet = mQBVendors.GetVendorDataByListId(objPurchaseOrderRet.VendorRef.ListID.GetValue)

                Dim strVendorEmail As String
                ' An absent email becomes an empty string, so the VendorEmail column is always
                ' written whenever a VendorRef exists. This keeps three columns matched by three
                ' values.
                If VendorRet.Email IsNot Nothing Then
                    strVendorEmail = VendorRet.Email.GetValue
                Else
                    strVendorEmail = ""
                End If
                strFields &= ",[VendorListId],[VendorName],[VendorEmail]"

                strValue = fAppendString(strValue, objPurchaseOrderRet.VendorRef.ListID.GetValue.ToString)
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorRef.FullName.GetValue.ToString))
                strValue = fAppendString(strValue, ic(strVendorEmail))

            End If
            If objPurchaseOrderRet.ClassRef IsNot Nothing Then

                strFields &= ",[ClassListId],[ClassName]"

                strValue = fAppendString(strValue, objPurchaseOrderRet.ClassRef.ListID.GetValue.ToString)
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ClassRef.FullName.GetValue.ToString))

            End If
            If objPurchaseOrderRet.TemplateRef IsNot Nothing Then

                strFields &= ",[TemplateListId],[TemplateName]"

                strValue = fAppendString(strValue, objPurchaseOrderRet.TemplateRef.ListID.GetValue.ToString)
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.TemplateRef.FullName.GetValue.ToString))
            End If
            If objPurchaseOrderRet.TxnDate IsNot Nothing Then
                strFields &= ",[TxnDate]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.TxnDate.GetValue.ToString)
            End If
            If objPurchaseOrderRet.RefNumber IsNot Nothing Then
                strFields &= ",[RefNumber]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.RefNumber.GetValue.ToString))

            End If
            ' strErrMsg collects problems with "~~~" separators. For example, an order with no
            ' ship-to entity and no inventory site ends up with "~~~ missing Ship to Entity~~~ No
            ' Inventory site" in ErrMsg.
            If objPurchaseOrderRet.ShipToEntityRef Is Nothing Then
                strErrMsg &= "~~~ missing Ship to Entity"
            Else
                strFields = strFields & ",[ShipToEntityListid],[ShipToEntityName]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.ShipToEntityRef.ListID.GetValue.ToString)
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipToEntityRef.FullName.GetValue.ToString))

            End If
            ' Address parts are optional one by one. Only the lines QuickBooks returned get a
            ' column, so a two-line address adds just ShipAddr1 and ShipAddr2.
            If objPurchaseOrderRet.ShipAddress Is Nothing Then
                strErrMsg &= "~~~ missing Ship to address"
            Else
                If objPurchaseOrderRet.ShipAddress.Addr1 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddr1]"
                    strValue = fAppendString(strValue, ic((objPurchaseOrderRet.ShipAddress.Addr1.GetValue.ToString)))

                End If
                If objPurchaseOrderRet.ShipAddress.Addr2 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddr2]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddress.Addr2.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddress.Addr3 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddr3]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddress.Addr3.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddress.Addr4 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddr4]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddress.Addr4.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddress.Addr5 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddr5]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddress.Addr5.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddress.City IsNot Nothing Then
                    strFields = strFields & ",[ShipCity]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddress.City.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddress.Country IsNot Nothing Then
                    strFields = strFields & ",[ShipCountry]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddress.Country.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddress.State IsNot Nothing Then
                    strFields = strFields & ",[ShipState]"
                    fAppendString(strValue, objPurchaseOrderRet.ShipAddress.State.GetValue.ToString)

                End If
                If objPurchaseOrderRet.ShipAddress.PostalCode IsNot Nothing Then
                    strFields = strFields & ",[ShipPostalCode]"
                    fAppendString(strValue, objPurchaseOrderRet.ShipAddress.PostalCode.GetValue.ToString)

                End If
            End If
            ' The address block is the formatted form of the ship-to address, stored in its own
            ' ShipAddrBlock1 to ShipAddrBlock5 columns. A missing block is not recorded in
            ' strErrMsg, unlike a missing ShipAddress.
            If objPurchaseOrderRet.ShipAddressBlock IsNot Nothing Then

                If objPurchaseOrderRet.ShipAddressBlock.Addr1 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddrBlock1]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddressBlock.Addr1.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddressBlock.Addr2 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddrBlock2]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddressBlock.Addr2.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddressBlock.Addr3 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddrBlock3]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddressBlock.Addr3.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddressBlock.Addr4 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddrBlock4]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddressBlock.Addr4.GetValue.ToString))

                End If
                If objPurchaseOrderRet.ShipAddressBlock.Addr5 IsNot Nothing Then
                    strFields = strFields & ",[ShipAddrBlock5]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.ShipAddressBlock.Addr5.GetValue.ToString))

                End If
            End If

            If objPurchaseOrderRet.VendorAddress Is Nothing Then
                strErrMsg = strErrMsg & "~~~ missing Vendor  address"
            Else
                strFields = strFields & ",[VendorAddr1]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddress.Addr1.GetValue.ToString))

                If objPurchaseOrderRet.VendorAddress.Addr2 IsNot Nothing Then
                    strFields = strFields & ",[VendorAddr2]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddress.Addr2.GetValue.ToString))

                End If
                If objPurchaseOrderRet.VendorAddress.Addr3 IsNot Nothing Then
                    strFields = strFields & ",[VendorAddr3]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddress.Addr3.GetValue.ToString))

                End If
                If objPurchaseOrderRet.VendorAddress.Addr4 IsNot Nothing Then
                    strFields = strFields & ",[VendorAddr4]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddress.Addr4.GetValue.ToString))

                End If
                If objPurchaseOrderRet.VendorAddress.Addr5 IsNot Nothing Then
                    strFields = strFields & ",[VendorAddr5]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddress.Addr5.GetValue.ToString))

                End If
                If objPurchaseOrderRet.VendorAddress.City IsNot Nothing Then
                    strFields = strFields & ",[VendorCity]"
                    strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddress.City.GetValue.ToString))

                End If
                If objPurchaseOrderRet.VendorAddress.State IsNot Nothing Then
                    strFields = strFields & ",[VendorState]"
                    fAppendString(strValue, objPurchaseOrderRet.VendorAddress.State.GetValue.ToString)

                End If
                If objPurchaseOrderRet.VendorAddress.PostalCode IsNot Nothing Then
                    strFields = strFields & ",[VendorPostalCode]"
                    fAppendString(strValue, objPurchaseOrderRet.VendorAddress.PostalCode.GetValue.ToString)

                End If

                If objPurchaseOrderRet.VendorAddress.Country IsNot Nothing Then
                    strFields = strFields & ",[VendorCountry]"
                    fAppendString(strValue, objPurchaseOrderRet.VendorAddress.Country.GetValue.ToString)

                End If
            End If

            ' VendorAddressBlock itself is dereferenced here without a Nothing check, unlike
            ' ShipAddressBlock above.
            If objPurchaseOrderRet.VendorAddressBlock.Addr1 IsNot Nothing Then
                strFields = strFields & ",[VendorAddrBlock1]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddressBlock.Addr1.GetValue.ToString))
            End If
            If objPurchaseOrderRet.VendorAddressBlock.Addr2 IsNot Nothing Then
                strFields = strFields & ",[VendorAddrBlock2]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddressBlock.Addr2.GetValue.ToString))
            End If
            If objPurchaseOrderRet.VendorAddressBlock.Addr3 IsNot Nothing Then
                strFields = strFields & ",[VendorAddrBlock3]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddressBlock.Addr3.GetValue.ToString))
            End If
            If objPurchaseOrderRet.VendorAddressBlock.Addr4 IsNot Nothing Then
                strFields = strFields & ",[VendorAddrBlock4]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddressBlock.Addr4.GetValue.ToString))
            End If
            If objPurchaseOrderRet.VendorAddressBlock.Addr5 IsNot Nothing Then
                strFields = strFields & ",[VendorAddrBlock5]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorAddressBlock.Addr5.GetValue.ToString))
            End If
            ' Reference fields such as terms, class, template, currency and inventory site are
            ' stored as two columns: the ListID and the FullName. In each case the FullName passes
            ' through ic and the ListID does not.
            If objPurchaseOrderRet.TermsRef IsNot Nothing Then
                strFields = strFields & ",[TermsRefListId],[TermsRefName]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.TermsRef.ListID.GetValue.ToString)
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.TermsRef.FullName.GetValue.ToString))
            End If
            ' Reads as "ShipMethodRef is present". The ship-method columns and FOB are written
            ' only together, so an order with a ship method but no FOB is noted in strErrMsg
            ' instead.
            If objPurchaseOrderRet.ShipMethodRef Is Nothing = False Then
                If objPurchaseOrderRet.FOB Is Nothing Then
                    strErrMsg &= "~~~Purchase Order ship type is missing"
                Else
                    strFields = strFields & ",[ShipMethodListId],[ShipMethodName]"
                    fAppendString(strValue, objPurchaseOrderRet.ShipMethodRef.ListID.GetValue.ToString)
                    fAppendString(strValue, ic(objPurchaseOrderRet.ShipMethodRef.FullName.GetValue.ToString))
                    strFields = strFields & ",[FOB]"
                    fAppendString(strValue, ic(objPurchaseOrderRet.FOB.GetValue.ToString))
                End If

            Else
                strErrMsg = "Shipping metod missing"
            End If
            ' The remaining optional fields follow the same rule: a column is added only when
            ' QuickBooks returned the element. An absent value leaves the column out of the INSERT
            ' rather than writing an empty value.
            If objPurchaseOrderRet.ExpectedDate IsNot Nothing Then
                strFields = strFields & ",[ExpectedDate]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.ExpectedDate.GetValue.ToString)
            End If
            If objPurchaseOrderRet.TotalAmount IsNot Nothing Then
                strFields = strFields & ",[TotalAmount]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.TotalAmount.GetValue.ToString)
            End If
            If objPurchaseOrderRet.CurrencyRef IsNot Nothing Then
                strFields = strFields & ",[CurrencyRefListId],[CurrencyRefName]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.CurrencyRef.ListID.GetValue.ToString)
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.CurrencyRef.FullName.GetValue.ToString))
            End If
            If objPurchaseOrderRet.ExchangeRate IsNot Nothing Then
                strFields = strFields & ",[ExchangeRate]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.ExchangeRate.GetValue.ToString)
            End If
            If objPurchaseOrderRet.TotalAmountInHomeCurrency IsNot Nothing Then
                strFields = strFields & ",[TotalAmontinHomeCurrency]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.TotalAmountInHomeCurrency.GetValue.ToString)
            End If
            ' Boolean values go in as the text of Boolean.ToString, which is "True" or "False".
            ' Text fields such as Memo and VendorMsg pass through ic first.
            If objPurchaseOrderRet.IsManuallyClosed IsNot Nothing Then
                strFields = strFields & ",[IsManuallyClosed]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.IsManuallyClosed.GetValue.ToString)
            End If
            If objPurchaseOrderRet.IsFullyReceived IsNot Nothing Then
                strFields = strFields & ",[IsFullyReceived]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.IsFullyReceived.GetValue.ToString)
            End If
            If objPurchaseOrderRet.Memo IsNot Nothing Then
                strFields = strFields & ",[Memo]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.Memo.GetValue.ToString))
            End If
            If objPurchaseOrderRet.VendorMsg IsNot Nothing Then
                strFields = strFields & ",[VendorMsg]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.VendorMsg.GetValue.ToString))
            End If
            If objPurchaseOrderRet.IsToBePrinted IsNot Nothing Then
                strFields = strFields & ",[IsToBePrinted]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.IsToBePrinted.GetValue.ToString)
            End If
            If objPurchaseOrderRet.IsToBeEmailed IsNot Nothing Then
                strFields = strFields & ",[IsToBeEmailed]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.IsToBeEmailed.GetValue.ToString)
            End If
            If objPurchaseOrderRet.Other1 IsNot Nothing Then
                strFields = strFields & ",[Other1]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.Other1.GetValue.ToString))
            End If
            If objPurchaseOrderRet.Other2 IsNot Nothing Then
                strFields = strFields & ",[Other2]"
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.Other2.GetValue.ToString))
            End If
            If objPurchaseOrderRet.ExternalGUID IsNot Nothing Then
                strFields = strFields & ",[ExternalGUID]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.ExternalGUID.GetValue.ToString)
            End If
            If objPurchaseOrderRet.InventorySiteRef Is Nothing Then
                strErrMsg &= "~~~ No Inventory site"
            Else
                strFields = strFields & ",[InventorySiteListid],[InventorySiteName]"
                strValue = fAppendString(strValue, objPurchaseOrderRet.InventorySiteRef.ListID.GetValue.ToString)
                strValue = fAppendString(strValue, ic(objPurchaseOrderRet.InventorySiteRef.FullName.GetValue.ToString))
            End If
            ' ErrMsg is added only when at least one problem was noted, so orders with complete
            ' data insert no ErrMsg value.
            If Not strErrMsg = "" Then
                strFields = strFields & ",[ErrMsg]"
                strValue = fAppendString(strValue, strErrMsg)
            End If

            ' Closes the values list. The statement has the form: Insert into tblPurchaseOrders
            ' ([TxnId],[EditSequence],...) values (...,...).
            strSQL = strFields & strValue & ")"
            Try
                objPOCommand.CommandText = strSQL
                objPOCommand.ExecuteNonQuery()
            Catch ex As VistaDBException
                ' VistaDB error 250 is treated here as a duplicate order. The user gets a message
                ' box, the event is logged, and a plain ApplicationException is thrown. The outer
                ' "Catch ex As ApplicationException" logs its message and rethrows it to
                ' SyncPurchaseOrders.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdatePurchaseOrderRecord: Duplicate Purchase Order detected. This indicates you " &
                   "probably are using more than a single quickbooks file.")
                    writeOutToLog(ex, False, "Duplicate Purchase Order detected.")
                    Throw New ApplicationException("Duplicate Purchase Order detected")
                Else
                    ' Every other VistaDB error logs the exact SQL text, so the failing statement
                    ' can be rerun by hand. It is then wrapped with the error id and message.
                    writeOutToLog(ex, False, strSQL)
                    Throw New ApplicationException("Err in PurchaseOrderRecord: SQL error # " & ex.ErrorId & " Message " &
                                   ex.LevelMessage, ex)
                End If
            End Try
            ' Leaves the outer Try after a successful insert. The Finally still runs and closes
            ' the connection.
            Exit Try
        Catch ex As ApplicationException
            writeOutToLog(ex.Message)
            Throw
        Catch ex As Exception
            writeOutToLog(ex)
            Throw New ApplicationException(
                    "Err in UpdatePurchaseOrderRecord: Purchase Orders may be out of sync!" & vbNewLine & ex.Message &
                    vbNewLine & ex.StackTrace, ex)
        Finally
            objvistadbconnection.Close()


        End Try
    End Sub

    ''' <summary>
    ''' Inserts one tblPurchaseOrderDetails row per entry in the order's line list. A plain line and
    ''' a group line are handled by separate branches that build the same kind of statement. Each
    ''' row carries the parent TxnId and a 1-based LineNumber. Lines without an ItemRef are skipped.
    ''' </summary>
    Public Sub InsertPODetailToLocal(objPurchaseOrderRet As IPurchaseOrderRet)
        'Insert a PurchaseOrder Detail Line record into a database

        'Connect to a datasource
        Dim strFields As String = ""
        Dim strValue As String = ""
        ' Created here but opened only when the first statement is ready, and closed in the
        ' Finally. An order whose lines are all skipped never opens it.
        Dim objvistadbconnection As New VistaDBConnection(My.Settings.dsTmpFile)
        Dim objPurchaseOrderDetailCommand As New VistaDBCommand


        Try
            ' With no line list, as when line items are not requested, the method inserts nothing
            ' and returns normally.
            If Not objPurchaseOrderRet.ORPurchaseOrderLineRetList Is Nothing Then
                For i As Integer = 0 To objPurchaseOrderRet.ORPurchaseOrderLineRetList.Count - 1

                    strFields = ""
                    Dim objPurchaseOrderLineGroupRet As Object = Nothing

                    Dim objORPurchaseOrderLineRet As IORPurchaseOrderLineRet = objPurchaseOrderRet.ORPurchaseOrderLineRetList.GetAt(i)

                    ' The statement is rebuilt from scratch for each line, so a line skipped by
                    ' Continue For leaves no leftover text for the next one.
                    strFields = "Insert into tblPurchaseOrderDetails ([TxnId],[LineNumber]"

                    strValue = ") values (" & Q(objPurchaseOrderRet.TxnID.GetValue) & "," & i + 1

                    'the response can be either a PurchaseOrderLineRet list or a PurchaseOrderLineGroupRet list
                    'the app needs to deal with each case separately.
                    If objORPurchaseOrderLineRet.PurchaseOrderLineRet IsNot Nothing Then


                        ' TxnLineID is tested with IsEmpty instead of a Nothing check. A line that
                        ' returned no id simply gets no TxnLineId column.
                        If Not objORPurchaseOrderLineRet.PurchaseOrderLineRet.TxnLineID.IsEmpty = True Then
                            strFields = strFields & ",[TxnLineId]"
                            strValue = fAppendString(strValue, objORPurchaseOrderLineRet.PurchaseOrderLineRet.TxnLineID.GetValue.ToString)
                        End If

                        ' A plain line with no item is skipped entirely. No row is written for it,
                        ' although the LineNumber of the lines after it still reflects its
                        ' position.
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.ItemRef Is Nothing Then Continue For

                        ' The order's RefNumber is copied onto each plain line row, so detail rows
                        ' can be matched by reference number without a join.
                        If Not objPurchaseOrderRet.RefNumber Is Nothing Then
                            strFields = strFields & ",[RefNumber]"
                            strValue = fAppendString(strValue, ic(objPurchaseOrderRet.RefNumber.GetValue.ToString))
                        End If

                        If Not objORPurchaseOrderLineRet.PurchaseOrderLineRet.ItemRef.ListID Is Nothing Then
                            strFields = strFields & ",[ItemRefListId]"
                            strValue = fAppendString(strValue, objORPurchaseOrderLineRet.PurchaseOrderLineRet.ItemRef.ListID.GetValue.
                                                        ToString)
                        End If

                        If Not objORPurchaseOrderLineRet.PurchaseOrderLineRet.ItemRef.FullName Is Nothing Then
                            strFields = strFields & ",[ItemRefName]"
                            strValue = fAppendString(strValue, (ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.ItemRef.FullName.GetValue.
                                                        ToString)))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.Desc IsNot Nothing Then
                            Dim mDesc As String = ""
                            mDesc = ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.Desc.GetValue.ToString)

                            strFields = strFields & ",[Desc]"

                            strValue = fAppendString(strValue, mDesc)
                        End If
                        ' Numeric values such as Quantity, Amount, ReceivedQuantity and
                        ' UnbilledQuantity are appended as raw text after a comma. Text and ListID
                        ' values go through Q, and names also go through ic. Rate is the exception
                        ' among numbers and is wrapped in Q.
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.Quantity IsNot Nothing Then
                            strFields = strFields & ",[Quantity]"

                            strValue = strValue & "," & objORPurchaseOrderLineRet.PurchaseOrderLineRet.Quantity.GetValue.ToString


                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.UnitOfMeasure IsNot Nothing Then
                            strFields = strFields & ",[UnitofMeasure]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.UnitOfMeasure.GetValue.ToString))
                        End If
                        ' An override unit-of-measure set adds two columns, OverrideUOMListID and
                        ' OverrideUOMName, each with its own value appended right after it.
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.OverrideUOMSetRef IsNot Nothing Then

                            strFields = strFields & ",[OverrideUOMListID]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineRet.OverrideUOMSetRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[OverrideUOMName]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.OverrideUOMSetRef.FullName.GetValue.ToString))

                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.Rate IsNot Nothing Then
                            strFields = strFields & ",[Rate]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineRet.Rate.GetValue.ToString)
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.ClassRef IsNot Nothing Then
                            strFields = strFields & ",[ClassListId]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineRet.ClassRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[ClassName]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.ClassRef.FullName.GetValue.ToString))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.Amount IsNot Nothing Then
                            strFields = strFields & ",[Amount]"
                            strValue = strValue & "," & objORPurchaseOrderLineRet.PurchaseOrderLineRet.Amount.GetValue.ToString
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.InventorySiteLocationRef IsNot Nothing Then
                            strFields = strFields & ",[InventorySiteRefListId]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineRet.InventorySiteLocationRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[InventorySiteRefName]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.InventorySiteLocationRef.FullName.GetValue.ToString))

                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.CustomerRef IsNot Nothing Then
                            strFields = strFields & ",[CustomerRefListId]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineRet.CustomerRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[CustomerRefName]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.CustomerRef.FullName.GetValue.ToString))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.ReceivedQuantity IsNot Nothing Then
                            strFields = strFields & ",[ReceivedQuantity]"
                            strValue = strValue & "," & objORPurchaseOrderLineRet.PurchaseOrderLineRet.ReceivedQuantity.
                                GetValue.ToString

                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.IsBilled IsNot Nothing Then
                            strFields = strFields & ",[IsBilled]"
                            strValue = strValue & "," & objORPurchaseOrderLineRet.PurchaseOrderLineRet.IsBilled.GetValue.ToString
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.IsManuallyClosed IsNot Nothing Then
                            strFields = strFields & ",[IsManuallyClosed]"
                            strValue = strValue & "," & objORPurchaseOrderLineRet.PurchaseOrderLineRet.IsManuallyClosed.
                                GetValue.ToString
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.Other1 IsNot Nothing Then
                            strFields = strFields & ",[Other1]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.Other1.GetValue.ToString))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.Other2 IsNot Nothing Then
                            strFields = strFields & ",[Other2]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.Other2.GetValue.ToString))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.UnbilledQuantity IsNot Nothing Then
                            strFields = strFields & ",[UnbilledQuantity]"
                            strValue = strValue & "," & objORPurchaseOrderLineRet.PurchaseOrderLineRet.UnbilledQuantity.GetValue.ToString
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.ManufacturerPartNumber IsNot Nothing Then

                            strFields = strFields & ",[ManufacturerPartNumber]"
                            ' A part number longer than 31 characters is cut to its first 31 and
                            ' the truncation is logged with the item name. For example, a
                            ' 40-character value keeps characters 1 to 31. Substring runs on the
                            ' value returned by ic, so the cut applies to that result.
                            If objORPurchaseOrderLineRet.PurchaseOrderLineRet.ManufacturerPartNumber.GetValue.ToString.Length > 31 Then
                                strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.ManufacturerPartNumber.GetValue.ToString).Substring(0, 31))
                                writeOutToLog("truncated manufacture part to fit into qb 31 character limit for item # " & objORPurchaseOrderLineRet.PurchaseOrderLineRet.ItemRef.FullName.GetValue.ToString)
                            Else
                                strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineRet.ManufacturerPartNumber.GetValue.ToString))
                            End If


                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineRet.ServiceDate IsNot Nothing Then
                            strFields = strFields & ",[ServiceDate]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineRet.ServiceDate.GetValue.ToString)
                        End If

                        ' Completes the plain-line statement. The Execute step below runs whatever
                        ' strFields holds once the branches are done.
                        strFields = strFields & strValue & ")"


                    End If
                    If objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet IsNot Nothing Then
                        ' objPurchaseOrderLineGroupRet is declared As Object, so member access
                        ' through it is late-bound and resolved at run time. A misspelled member
                        ' compiles but fails only when that line runs.
                        objPurchaseOrderLineGroupRet = objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet

                        If Not objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.TxnLineID.IsEmpty = True Then
                            strFields = strFields & ",[TxnLineId]"
                            strValue = fAppendString(strValue, objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.TxnLineID.GetValue.ToString)
                        End If
                        ' A group line with no ItemRef is skipped like a plain line. This check
                        ' follows the TxnLineId step, whose partial text is discarded by the reset
                        ' at the top of the loop.
                        If objPurchaseOrderLineGroupRet.ItemRef Is Nothing Then Continue For

                        If objPurchaseOrderLineGroupRet.ItemRef.ListID IsNot Nothing Then
                            strFields = strFields & ",[ItemRefListId]"
                            strValue = fAppendString(strValue, objPurchaseOrderLineGroupRet.ItemRef.ListID.GetValue.
                                                        ToString)
                        End If

                        If objPurchaseOrderLineGroupRet.ItemRef.FullName IsNot Nothing Then
                            strFields = strFields & ",[ItemRefName]"
                            strValue = fAppendString(strValue, ic(objPurchaseOrderLineGroupRet.ItemRef.FullName.GetValue.ToString))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.Desc IsNot Nothing Then
                            strFields = strFields & ",[Desc]"

                            strValue = fAppendString(strValue, ic(objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.Desc.GetValue.ToString))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.Quantity IsNot Nothing Then
                            strFields = strFields & ",[Quantity]"

                            strValue = strValue & "," & objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.Quantity.GetValue.ToString


                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.UnitOfMeasure IsNot Nothing Then
                            strFields = strFields & ",[UnitofMeasure]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.UnitOfMeasure.GetValue.ToString))
                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.OverrideUOMSetRef IsNot Nothing Then

                            strFields = strFields & ",[OverrideUOMListID]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.OverrideUOMSetRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[OverrideUOMName]"
                            strValue = strValue & "," & Q(ic(objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.OverrideUOMSetRef.FullName.GetValue.ToString))

                        End If
                        If objPurchaseOrderLineGroupRet.Rate IsNot Nothing Then
                            strFields = strFields & ",[Rate]"
                            strValue = strValue & "," & Q(objPurchaseOrderLineGroupRet.Rate.GetValue.ToString)
                        End If
                        If objPurchaseOrderLineGroupRet.ClassRef IsNot Nothing Then
                            strFields = strFields & ",[ClassListId]"
                            strValue = strValue & "," & Q(objPurchaseOrderLineGroupRet.ClassRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[ClassName]"
                            strValue = strValue & "," & Q(ic(objPurchaseOrderLineGroupRet.ClassRef.FullName.GetValue.ToString))
                        End If
                        If objPurchaseOrderLineGroupRet.Amount IsNot Nothing Then
                            strFields = strFields & ",[Amount]"
                            strValue = strValue & "," & objPurchaseOrderLineGroupRet.Amount.GetValue.ToString
                        End If
                        If objPurchaseOrderLineGroupRet.InventorySiteLocationRef IsNot Nothing Then
                            strFields = strFields & ",[InventorySiteRefListId]"
                            strValue = strValue & "," & Q(objPurchaseOrderLineGroupRet.InventorySiteLocationRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[InventorySiteRefName]"
                            strValue = strValue & "," & Q(ic(objPurchaseOrderLineGroupRet.InventorySiteLocationRef.FullName.GetValue.ToString))
                        End If
                        If objPurchaseOrderLineGroupRet.CustomerRef IsNot Nothing Then
                            strFields = strFields & ",[CustomerRefListId]"
                            strValue = strValue & "," & Q(objPurchaseOrderLineGroupRet.CustomerRef.ListID.GetValue.ToString)
                            strFields = strFields & ",[CustomerRefName]"
                            strValue = strValue & "," & Q(ic(objPurchaseOrderLineGroupRet.CustomerRef.FullName.GetValue.ToString))
                        End If
                        If objPurchaseOrderLineGroupRet.ReceivedQuantity IsNot Nothing Then
                            strFields = strFields & ",[ReceivedQuantity]"
                            strValue = strValue & "," & objPurchaseOrderLineGroupRet.ReceivedQuantity.GetValue.ToString
                        End If
                        If objPurchaseOrderLineGroupRet.IsBilled IsNot Nothing Then
                            strFields = strFields & ",[IsBilled]"
                            strValue = strValue & "," & objPurchaseOrderLineGroupRet.Invoiced.GetValue.ToString
                        End If

                        If objPurchaseOrderLineGroupRet.IsManuallyClosed IsNot Nothing Then
                            strFields = strFields & ",[IsManuallyClosed]"
                            strValue = strValue & "," & objPurchaseOrderLineGroupRet.IsManuallyClosed.GetValue.ToString
                        End If
                        If objPurchaseOrderLineGroupRet.Other1 IsNot Nothing Then
                            strFields = strFields & ",[Other1]"
                            strValue = strValue & "," & Q(ic(objPurchaseOrderLineGroupRet.Other1.GetValue.ToString))
                        End If
                        If objPurchaseOrderLineGroupRet.Other2 IsNot Nothing Then
                            strFields = strFields & ",[Other2]"
                            strValue = strValue & "," & Q(ic(objPurchaseOrderLineGroupRet.Other2.GetValue.ToString))
                        End If
                        If objPurchaseOrderLineGroupRet.UnbilledQuantity IsNot Nothing Then
                            strFields = strFields & ",[UnbilledQuantity]"
                            strValue = strValue & "," & objPurchaseOrderLineGroupRet.UnbilledQuantity.GetValue.ToString
                        End If

                        ' Applies the same 31-character cut and log message as the plain-line
                        ' branch, here reached through the late-bound group object.
                        If objPurchaseOrderLineGroupRet.ManufacturerPartNumber IsNot Nothing Then

                            strFields = strFields & ",[ManufacturerPartNumber]"
                            If objPurchaseOrderLineGroupRet.ManufacturerPartNumber.GetValue.ToString.Length > 31 Then
                                strValue = strValue & "," & Q(ic(objPurchaseOrderLineGroupRet.ManufacturerPartNumber.
                                                                     GetValue.ToString).Substring(0, 31))
                                writeOutToLog("truncated manufacture part to fit into qb 31 character limit for item # " & objPurchaseOrderLineGroupRet.ItemRef.FullName.GetValue.ToString)

                            Else
                                strValue = strValue & "," & Q(ic(objPurchaseOrderLineGroupRet.ManufacturerPartNumber.GetValue.ToString))
                            End If


                        End If
                        If objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.ServiceDate IsNot Nothing Then
                            strFields = strFields & ",[ServiceDate]"
                            strValue = strValue & "," & Q(objORPurchaseOrderLineRet.PurchaseOrderLineGroupRet.ServiceDate.GetValue.ToString)
                        End If
                        ' Completes the group-line statement in the same form as the plain-line
                        ' one.
                        strFields = strFields & strValue & ")"

                    End If

                    ' strFields is never empty at this point, because it is set before either
                    ' branch. So every line that reaches here is executed. Lines that hit Continue
                    ' For never get here.
                    If Not strFields = "" Then
                        ' Opens the connection on the first line to be written and reuses it,
                        ' along with the single command object, for every later line of this
                        ' order.
                        If objvistadbconnection.State <> ConnectionState.Open Then objvistadbconnection.Open()
                        objPurchaseOrderDetailCommand.Connection = objvistadbconnection
                        objPurchaseOrderDetailCommand.CommandText = strFields
                        objPurchaseOrderDetailCommand.ExecuteNonQuery()

                    End If

                Next

            End If


        Catch ex As ApplicationException
            ' Only the stack trace is logged. The new exception thrown here carries no message or
            ' inner exception, so the log entry is the only record of the original failure.
            writeOutToLog(ex.StackTrace)
            Throw New ApplicationException

        Catch ex As Exception
            writeOutToLog(ex.StackTrace)
            Throw New Exception
        Finally
            ' Runs on success, on the early returns and on every exception path. Close is also
            ' called when the connection was never opened.
            objvistadbconnection.Close()
        End Try
    End Sub
End Class
