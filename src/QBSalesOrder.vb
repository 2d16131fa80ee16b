Imports QBFC13Lib

Public Class QBSalesOrder
    Dim mQBSession As QBSessionManager
    Dim mQBFunctions As QBFunctions
    ''' <summary>
    ''' Used by InsertSOHeaderToLocal to fetch each order's customer record for its email. It is
    ''' built in the constructor from the same QBFunctions instance, so it shares the QuickBooks
    ''' connection.
    ''' </summary>
    Dim mQBCustomers As QBCustomers
    ''' <summary>
    ''' Progress window driven by SyncSalesOrders. It is created here along with the object, so it
    ''' is a different window from the frmMultiStepStatus passed to the constructor, which goes only
    ''' to QBCustomers.
    ''' </summary>
    Private mMultistepStatus As New frmMultiStepStatus
    Private Shared ReadOnly DDA As VistaDB.DDA.IVistaDBDDA = VistaDB.DDA.VistaDBEngine.Connections.OpenDDA()

    ''' <summary>
    ''' Both arguments must already be set up: the QuickBooks connection is read from lQBFunctions
    ''' at once, and a Nothing lQBFunctions fails here with a NullReferenceException.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        Me.mQBSession = lQBFunctions.QBConnection
        Me.mQBFunctions = lQBFunctions
        Me.mQBCustomers = New QBCustomers(mQBFunctions, lMultistepStatus)
    End Sub

    ''' <summary>
    ''' Pulls sales orders from QuickBooks and rebuilds the local tblSalesOrders and
    ''' tblSalesOrderDetails from them, showing progress and allowing cancel. An empty
    ''' strModifiedFromdatetime requests every sales order. Any other value must parse with
    ''' DateTime.Parse and limits the query to orders modified from that moment on. Text that does
    ''' not parse throws FormatException, which the outer Catch turns into a message box and an
    ''' ApplicationException.
    ''' </summary>
    Public Sub SyncSalesOrders(Optional ByVal strModifiedFromdatetime As String = "")
        Try
            mMultistepStatus.AddStep("Requesting Sales orders from Quickbooks")
            mMultistepStatus.AddStep("Saving Sales orders from Quickbooks")
            ' Minimum and Maximum are both 0, so the bar stays empty while the request is in
            ' flight. The real range is set once the order count is known.
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.MyProgressBar.Maximum = 0
            mMultistepStatus.lblMaximumRecord.Text = 0
            mMultistepStatus.lblDataType.Text = "Requesting Sales orders from QuickBooks... "
            mMultistepStatus.Show()

            ' Every request builder in this class calls SetRequestObject with these same
            ' arguments.
            Dim myMsgSetRequest As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            Dim salesOrderQuery As ISalesOrderQuery = myMsgSetRequest.AppendSalesOrderQueryRq

            If Not strModifiedFromdatetime = "" Then
                salesOrderQuery.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.ModifiedDateRangeFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime))
            End If

            ' InsertSOHeaderToLocal passes each order to InsertSODetailToLocal, which reads
            ' ORSalesOrderLineRetList. Without line items in the response that list is Nothing,
            ' and no detail rows are written.
            salesOrderQuery.IncludeLineItems.SetValue(True)

            ' The request XML is written before the round trip and the response XML after it, so
            ' the request is logged even if DoRequests throws.
            Call WriteXMLtoLogDirectory(myMsgSetRequest.ToXMLString, "msgset_REQUEST.xml")

            ' DoRequests blocks until QuickBooks answers. The window is not pumped during this
            ' call, only inside the save loop below.
            Dim myMsgSetResponse As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(myMsgSetRequest)
            Call WriteXMLtoLogDirectory(myMsgSetResponse.ToXMLString, "msgset_response.xml")

            Dim responseList As IResponse = Nothing
            ' The code relies on CheckQBResponseForErrors setting responseList in both outcomes:
            ' on False it inspects the status fields, and on True it reads Detail. A False result
            ' with status 0 neither throws nor saves, and the local tables keep their previous
            ' rows.
            If Not QBFunctions.CheckQBResponseForErrors(myMsgSetResponse, mQBFunctions.MyQuickBooksCountry, responseList) Then
                Dim responseStatusCode As Integer = responseList.StatusCode
                Dim responseStatusMessage As String = responseList.StatusMessage
                Dim responseStatusSeverity As String = responseList.StatusSeverity
                ' Status 1 is treated as an empty result. The sub returns before the delete
                ' statements run, so the local tables keep whatever the last successful run
                ' stored.
                If responseStatusCode = 1 Then ' no record found
                    mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                    Exit Sub
                ElseIf responseStatusCode <> 0 Then
                    ' The Replace turns each pair of adjacent double quotes into <empty>, so a
                    ' message reading Name "" not found becomes Name <empty> not found. The outer
                    ' Catch takes this exception, shows it in a message box and rethrows it as an
                    ' ApplicationException.
                    Throw New Exception("Err in ExportSalesOrders: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                        "StatusCode: " & responseStatusCode & vbCrLf & vbCrLf & _
                        "StatusMessage: " & responseStatusMessage.Replace("""""", "<empty>") _
                        & vbCrLf & vbCrLf & "StatusSeverity: " & responseStatusSeverity)
                End If
            Else
                Try
                    ' Both tables are emptied before any insert, so after a filtered run they hold
                    ' only the orders modified since the given time, not the full history. The two
                    ' deletes are separate statements with no shared transaction here. A failure
                    ' after them leaves the tables partly filled or empty.
                    ExecuteSqlinTempDB("Delete from tblSalesOrders", "default")
                    ExecuteSqlinTempDB("Delete from tblSalesOrderDetails", "default")

                    ' With IncludeLineItems set, each element of this list carries its own lines
                    ' for InsertSODetailToLocal.
                    Dim salesOrderRetList As ISalesOrderRetList = responseList.Detail
                    mMultistepStatus.UpdateStepstatus("Requesting Sales orders from Quickbooks", "Complete")
                    mMultistepStatus.UpdateStepstatus("Saving Sales orders from Quickbooks", "Evaluating")
                    mMultistepStatus.MyProgressBar.Minimum = 0
                    ' Maximum equals the order count and Step is 1, so the last PerformStep fills
                    ' the bar. For 3 orders it goes 1, 2, 3 of 3.
                    mMultistepStatus.MyProgressBar.Maximum = salesOrderRetList.Count
                    mMultistepStatus.lblMaximumRecord.Text = salesOrderRetList.Count
                    mMultistepStatus.MyProgressBar.Value = 0
                    mMultistepStatus.MyProgressBar.Step = 1
                    mMultistepStatus.lblDataType.Text = "Evaluating QB Sales orders..."

                    ' Each non-null order is written header first, then its lines, one order at a
                    ' time. An exception from InsertSOHeaderToLocal stops the loop at that order,
                    ' and the orders before it stay stored.
                    For z As Integer = 0 To salesOrderRetList.Count - 1
                        Dim salesOrderRet As ISalesOrderRet = salesOrderRetList.GetAt(z)
                        If Not salesOrderRet Is Nothing Then
                            InsertSOHeaderToLocal(salesOrderRet)
                        End If
                        mMultistepStatus.MyProgressBar.PerformStep()
                        ' The label shows the zero-based index z, so for 3 orders it reads 0, 1, 2
                        ' while the bar reaches 3.
                        mMultistepStatus.CurrentRecordNumber.Text = z
                        mMultistepStatus.Refresh()
                        ' DoEvents lets the window repaint and handle a Cancel click between
                        ' orders; without it the cancel flag could not change during the loop. It
                        ' also lets any other pending UI events run in the middle of the save.
                        Application.DoEvents()
                        ' Cancelling returns at once. Orders already inserted stay in the tables,
                        ' the rest are missing, and the saving step is never marked complete.
                        If mMultistepStatus.getIsCanceled Then
                            Exit Sub
                        End If
                        ' Drops this iteration's reference to the order before the next GetAt.
                        salesOrderRet = Nothing
                    Next
                    mMultistepStatus.UpdateStepstatus("Saving Sales orders from Quickbooks", "Complete")
                Catch ex As Exception
                    ' Logs, then wraps. The outer Catch therefore shows the wrapper's text, Error
                    ' in Sync Sales orders, rather than the original message, and it does not pass
                    ' the wrapper on as an inner exception.
                    writeOutToLog(ex, False)
                    Throw New ApplicationException("Error in Sync Sales orders", ex)
                End Try
            End If
        Catch ex As Exception
            ' Every failure in the method ends here. The user sees a message box, and the caller
            ' still gets an ApplicationException that carries only the message text, not the
            ' original exception or its stack trace.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Throw New ApplicationException("Failure in Export. Exact message is" & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Follows the same query-and-rebuild flow as SyncSalesOrders, without the progress window or
    ''' cancel check, and it also asks for linked transactions. The same strModifiedFromdatetime
    ''' rules apply: an empty string means no date filter, and unparsable text ends in the outer
    ''' Catch.
    ''' </summary>
    Public Sub ExportSalesOrders(Optional ByVal strModifiedFromdatetime As String = "")

        Try
            Dim myMsgSetRequest As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            Dim salesOrderQuery As ISalesOrderQuery = myMsgSetRequest.AppendSalesOrderQueryRq

            If Not strModifiedFromdatetime = "" Then
                salesOrderQuery.ORTxnNoAccountQuery.TxnFilterNoAccount.ORDateRangeFilter.ModifiedDateRangeFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime))
            End If

            salesOrderQuery.IncludeLineItems.SetValue(True)
            ' InsertSOHeaderToLocal reads no linked-transaction fields, so this flag changes the
            ' response returned but not the rows stored.
            salesOrderQuery.IncludeLinkedTxns.SetValue(True)

            Call WriteXMLtoLogDirectory(myMsgSetRequest.ToXMLString, "msgset_REQUEST.xml")

            Dim myMsgSetResponse As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(myMsgSetRequest)
            Call WriteXMLtoLogDirectory(myMsgSetResponse.ToXMLString, "msgset_response.xml")

            Dim responseList As IResponse = Nothing
            If Not QBFunctions.CheckQBResponseForErrors(myMsgSetResponse, mQBFunctions.MyQuickBooksCountry, responseList) Then
                Dim responseStatusCode As Integer = responseList.StatusCode
                Dim responseStatusMessage As String = responseList.StatusMessage
                Dim responseStatusSeverity As String = responseList.StatusSeverity
                If responseStatusCode = 1 Then ' no record found
                    ' A no-record status returns silently before the deletes, so the earlier local
                    ' rows remain.
                    Exit Sub
                ElseIf responseStatusCode <> 0 Then
                    Throw New Exception("Err in ExportSalesOrders: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                        "StatusCode: " & responseStatusCode & vbCrLf & vbCrLf & _
                        "StatusMessage: " & responseStatusMessage.Replace("""""", "<empty>") _
                        & vbCrLf & vbCrLf & "StatusSeverity: " & responseStatusSeverity)
                End If
            Else
                Try
                    ' This is the same full wipe as in SyncSalesOrders. Both methods share the two
                    ' tables, so whichever runs last decides their content.
                    ExecuteSqlinTempDB("Delete from tblSalesOrders", "default")
                    ExecuteSqlinTempDB("Delete from tblSalesOrderDetails", "default")

                    Dim salesOrderRetList As ISalesOrderRetList = responseList.Detail

                    ' Same per-order insert as SyncSalesOrders, but without progress or cancel. An
                    ' exception from any order stops the loop, and later orders are not written.
                    For z As Integer = 0 To salesOrderRetList.Count - 1
                        Dim salesOrderRet As ISalesOrderRet = salesOrderRetList.GetAt(z)
                        If Not salesOrderRet Is Nothing Then
                            InsertSOHeaderToLocal(salesOrderRet)
                        End If
                        salesOrderRet = Nothing
                    Next
                Catch ex As Exception
                    ' Rethrows the original exception, whereas SyncSalesOrders wraps it, so the
                    ' outer message box here shows the underlying error text.
                    writeOutToLog(ex)
                    Throw
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Throw New ApplicationException("Failure in Export. Exact message is" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one INSERT for tblSalesOrders from an order returned by QuickBooks, then calls
    ''' InsertSODetailToLocal for its lines. Column names go into SQLInsertPart and values into
    ''' SQLValues, and the final statement pairs them by position, so every column added needs
    ''' exactly one value in the matching place. Optional QuickBooks fields that are Nothing add
    ''' neither. Data problems do not stop the insert: they are collected in ErrorDescriptors and
    ''' stored in ErrMsg.
    ''' </summary>
    Public Sub InsertSOHeaderToLocal(ByVal objSalesOrderRet As ISalesOrderRet)
        Dim SQLInsertPart As String = ""
        Dim SQLValues As String = ""
        Dim ErrorDescriptors As String = ""
        Dim ShipCountryLoopUp As String = ""
        Dim ShipStateLoopUp As String = ""

        ' Used for the header insert only. It stays open while InsertSODetailToLocal opens its own
        ' connection to the same file, and the Finally closes it on every path.
        Dim vistaDBConnection As New VistaDB.Provider.VistaDBConnection(My.Settings.dsTmpFile)

        Dim vistaDBCommand As New VistaDB.Provider.VistaDBCommand

        Dim MyTime As String = Now.ToString
        Try

            vistaDBConnection.Open()
            vistaDBCommand.Connection = vistaDBConnection

            ' TxnId and EditSequence are read without a Nothing check, so an order missing either
            ' raises a NullReferenceException, which ends as the out-of-sync ApplicationException
            ' below.
            SQLInsertPart = "Insert into tblSalesOrders ([TxnId],[EditSequence]"
            SQLValues = ") values (" & Q(ic(objSalesOrderRet.TxnID.GetValue.ToString)) & "," &
                Q(ic(objSalesOrderRet.EditSequence.GetValue.ToString))

            If Not objSalesOrderRet.TimeCreated Is Nothing Then
                SQLInsertPart &= ",[TimeCreated]"
                ' Dates, amounts and flags go in as the ToString text of the returned value, so
                ' their format follows the machine's current culture settings.
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.TimeCreated.GetValue.ToString)
            End If

            If Not objSalesOrderRet.TimeModified Is Nothing Then
                SQLInsertPart &= ",[TimeModified]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.TimeModified.GetValue.ToString)
            End If

            If Not objSalesOrderRet.TxnNumber Is Nothing Then
                SQLInsertPart &= ",[TxnNumber]"
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.TxnNumber.GetValue.ToString))
            End If

            If Not objSalesOrderRet.CustomerRef Is Nothing Then
                Dim CustomerEmail As String
                ' Each order costs an extra customer query to QuickBooks. The result is used
                ' without a Nothing check, so a lookup that returns Nothing raises a
                ' NullReferenceException here and aborts this order with the out-of-sync error. A
                ' customer without an email gets an empty string.
                Dim aCustomerRecord As ICustomerRet = mQBCustomers.GetCustomerDataByListId(ic(objSalesOrderRet.CustomerRef.ListID.GetValue))

                If Not aCustomerRecord.Email Is Nothing Then
                    CustomerEmail = aCustomerRecord.Email.GetValue
                Else
                    CustomerEmail = ""
                End If

                ' Three columns are added together, matching the three values appended below in
                ' the same order.
                SQLInsertPart &= ",[CustomerListId],[CustomerName],[CustomerEmail]"
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CustomerRef.ListID.GetValue.ToString))
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CustomerRef.FullName.GetValue.ToString))
                SQLValues = fAppendString(SQLValues, ic(CustomerEmail))
            End If

            If Not objSalesOrderRet.ClassRef Is Nothing Then
                If Not objSalesOrderRet.ClassRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[ClassListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ClassRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.ClassRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[ClassName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ClassRef.FullName.GetValue.ToString))
                End If
            End If

            If Not objSalesOrderRet.TemplateRef Is Nothing Then
                If Not objSalesOrderRet.TemplateRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[TemplateListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.TemplateRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.TemplateRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[TemplateName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.TemplateRef.FullName.GetValue.ToString))
                End If
            End If

            If Not objSalesOrderRet.TxnDate Is Nothing Then
                SQLInsertPart &= ",[TxnDate]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.TxnDate.GetValue.ToString)
            End If

            If Not objSalesOrderRet.RefNumber Is Nothing Then
                SQLInsertPart &= ",[RefNumber]"
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.RefNumber.GetValue.ToString))
            End If

            ' Do Shipping address 

            If objSalesOrderRet.ShipAddress Is Nothing Then
                ' A missing ship address adds no Ship columns and only records the problem, which
                ' is later stored in ErrMsg. Entries are joined with ~~~, so a missing ship
                ' address plus a missing bill address gives ~~~ missing Ship to address~~~ missing
                ' Bill to address.
                ErrorDescriptors &= "~~~" & " missing Ship to address"
            Else
                If Not objSalesOrderRet.ShipAddress.Addr1 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddr1]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.Addr1.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddress.Addr2 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddr2]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.Addr2.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddress.Addr3 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddr3]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.Addr3.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddress.Addr4 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddr4]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.Addr4.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddress.Addr5 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddr5]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.Addr5.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddress.City Is Nothing Then
                    SQLInsertPart &= ",[ShipCity]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.City.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddress.Country Is Nothing Then
                    ' validateQBData returns BAD when vCountries rejects the value; any other
                    ' result selects the branch below. A rejected country is noted, and because
                    ' BAD matches neither named case it falls to Case Else.
                    ShipCountryLoopUp = validateQBData(ic(objSalesOrderRet.ShipAddress.Country.GetValue.ToString), vCountries)
                    If ShipCountryLoopUp = "BAD" Then
                        ErrorDescriptors &= "~~~Sales Order Ship To Country: " & ic(objSalesOrderRet.ShipAddress.Country.GetValue.ToString) & " invalid"
                    End If
                Else
                    ' No country is treated as the United States, so the state is then checked
                    ' against vStates.
                    ShipCountryLoopUp = "UNITED_STATES"
                End If

                ' Branches on the validated country: US states are checked against vStates and
                ' Canadian provinces against vProvidences. Anything else, including BAD, takes
                ' state, postal code and country as QuickBooks sent them. Example: a rejected
                ' country gives BAD, which lands in Case Else, and the raw state is taken
                ' unchecked.
                Select Case ShipCountryLoopUp.ToUpper
                    Case "UNITED_STATES"

                        ' A US address without a state is noted as missing. The postal code is
                        ' read only when the state passes validation, so an invalid state also
                        ' drops the postal code.
                        If Not objSalesOrderRet.ShipAddress.State Is Nothing Then
                            ShipStateLoopUp = validateQBData(ic(objSalesOrderRet.ShipAddress.State.GetValue.ToString), vStates)
                            If Not ShipStateLoopUp = "BAD" Then
                                'Value is acceptable
                                SQLInsertPart &= ",[ShipState]"
                                fAppendString(SQLValues, ShipStateLoopUp)
                                If Not objSalesOrderRet.ShipAddress.PostalCode Is Nothing Then
                                    SQLInsertPart &= ",[ShipPostalCode]"
                                    fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.PostalCode.GetValue.ToString))
                                End If
                            Else
                                ' The rejected state is quoted in the note, and no state or postal
                                ' code column is added for it.
                                ErrorDescriptors &= "~~~Sales Order Ship to State Code: " & ic(objSalesOrderRet.ShipAddress.State.GetValue.ToString) & " invalid"
                            End If

                        Else
                            ErrorDescriptors &= "~~~Sales Order Ship to State Code is missing"
                        End If
                        ' The ShipCountry column is named on every US path, whether or not the
                        ' state passed, with the fixed text UNITED_STATES as its value.
                        SQLInsertPart &= ",[ShipCountry]"
                        fAppendString(SQLValues, "UNITED_STATES")
                    Case "CANADA"
                        ' Canadian provinces follow the US rule against vProvidences: the postal
                        ' code is used only when the province passes, and a note is recorded
                        ' otherwise.
                        If Not objSalesOrderRet.ShipAddress.State Is Nothing Then
                            ShipStateLoopUp = validateQBData(ic(objSalesOrderRet.ShipAddress.State.GetValue.ToString), vProvidences)
                            If Not ShipStateLoopUp = "BAD" Then
                                'Value is acceptable
                                SQLInsertPart &= ",[ShipState]"
                                fAppendString(SQLValues, ShipStateLoopUp)
                                If Not objSalesOrderRet.ShipAddress.PostalCode Is Nothing Then
                                    SQLInsertPart &= ",[ShipPostalCode]"
                                    fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.PostalCode.GetValue.ToString))
                                End If
                            Else
                                ErrorDescriptors &= "~~~Sales Order Ship To Providence: " & ic(objSalesOrderRet.ShipAddress.State.GetValue.ToString) & " invalid"
                            End If
                        Else
                            ErrorDescriptors &= "~~~Sales Order Ship To Providence: is missing"
                        End If
                        SQLInsertPart &= ",[ShipCountry]"
                        fAppendString(SQLValues, ShipCountryLoopUp)
                    Case Else
                        ' Outside the US and Canada nothing is validated. Each part is added only
                        ' when present.
                        If Not objSalesOrderRet.ShipAddress.State Is Nothing Then
                            SQLInsertPart &= ",[ShipState]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.State.GetValue.ToString))
                        End If

                        If Not objSalesOrderRet.ShipAddress.PostalCode Is Nothing Then
                            SQLInsertPart &= ",[ShipPostalCode]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.PostalCode.GetValue.ToString))
                        End If

                        If Not objSalesOrderRet.ShipAddress.Country Is Nothing Then
                            SQLInsertPart &= ",[ShipCountry]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddress.Country.GetValue.ToString))
                        End If

                End Select

            End If


            ' The address block lines are copied as given, with no validation.
            If Not objSalesOrderRet.ShipAddressBlock Is Nothing Then
                If Not objSalesOrderRet.ShipAddressBlock.Addr1 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddrBlock1]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddressBlock.Addr1.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddressBlock.Addr2 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddrBlock2]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddressBlock.Addr2.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddressBlock.Addr3 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddrBlock3]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddressBlock.Addr3.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddressBlock.Addr4 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddrBlock4]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddressBlock.Addr4.GetValue.ToString))
                End If

                If Not objSalesOrderRet.ShipAddressBlock.Addr5 Is Nothing Then
                    SQLInsertPart &= ",[ShipAddrBlock5]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ShipAddressBlock.Addr5.GetValue.ToString))
                End If
            End If
            'BILL TO 'bill to'

            If objSalesOrderRet.BillAddress Is Nothing Then
                ' The bill address follows the same steps as the ship address and reuses
                ' ShipCountryLoopUp and ShipStateLoopUp. The ship values in them are not read
                ' again after this point.
                ErrorDescriptors &= "~~~" & " missing Bill to address"
            Else

                If Not objSalesOrderRet.BillAddress.Addr1 Is Nothing Then
                    SQLInsertPart &= ",[BillAddr1]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.Addr1.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddress.Addr2 Is Nothing Then
                    SQLInsertPart &= ",[BillAddr2]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.Addr2.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddress.Addr3 Is Nothing Then
                    SQLInsertPart &= ",[BillAddr3]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.Addr3.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddress.Addr4 Is Nothing Then
                    SQLInsertPart &= ",[BillAddr4]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.Addr4.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddress.Addr5 Is Nothing Then
                    SQLInsertPart &= ",[BillAddr5]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.Addr5.GetValue.ToString))
                End If
                If Not objSalesOrderRet.BillAddress.City Is Nothing Then
                    SQLInsertPart &= ",[BillCity]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.City.GetValue.ToString))
                End If
                If Not objSalesOrderRet.BillAddress.Country Is Nothing Then
                    ' The bill country is validated against vCountries like the ship country, and
                    ' a missing one also defaults to UNITED_STATES.
                    ShipCountryLoopUp = validateQBData(ic(objSalesOrderRet.BillAddress.Country.GetValue.ToString), vCountries)
                    If ShipCountryLoopUp = "BAD" Then
                        ErrorDescriptors &= "~~~Sales Order Ship To Country: " & ic(objSalesOrderRet.BillAddress.Country.GetValue.ToString) & " invalid"
                    End If
                Else
                    ShipCountryLoopUp = "UNITED_STATES"
                End If

                ' Same three-way branch as the ship address, this time filling the Bill columns.
                Select Case ShipCountryLoopUp.ToUpper
                    Case "UNITED_STATES"

                        If Not objSalesOrderRet.BillAddress.State Is Nothing Then
                            ShipStateLoopUp = validateQBData(ic(objSalesOrderRet.BillAddress.State.GetValue.ToString), vStates)
                            If Not ShipStateLoopUp = "BAD" Then
                                'Value is acceptable
                                SQLInsertPart &= ",[BillState]"
                                fAppendString(SQLValues, ShipStateLoopUp)
                                If Not objSalesOrderRet.BillAddress.PostalCode Is Nothing Then
                                    SQLInsertPart &= ",[BillPostalCode]"
                                    fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.PostalCode.GetValue.ToString))
                                End If
                            Else
                                ErrorDescriptors &= "~~~Sales Order Bill to State Code: " & ic(objSalesOrderRet.BillAddress.State.GetValue.ToString) & " invalid"
                            End If

                        Else
                            ErrorDescriptors &= "~~~Sales Order Bill to State Code is missing"
                        End If
                        ' BillCountry is named on every US path, state valid or not.
                        SQLInsertPart &= ",[BillCountry]"
                        fAppendString(SQLValues, "UNITED_STATES")
                    Case "CANADA"
                        If Not objSalesOrderRet.BillAddress.State Is Nothing Then
                            ShipStateLoopUp = validateQBData(ic(objSalesOrderRet.BillAddress.State.GetValue.ToString), vProvidences)
                            If Not ShipStateLoopUp = "BAD" Then
                                'Value is acceptable
                                SQLInsertPart &= ",[BillState]"
                                fAppendString(SQLValues, ShipStateLoopUp)
                                If Not objSalesOrderRet.BillAddress.PostalCode Is Nothing Then
                                    SQLInsertPart &= ",[BillPostalCode]"
                                    fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.PostalCode.GetValue.ToString))
                                End If
                            Else
                                ErrorDescriptors &= "~~~Sales OrderBill To Providence: " & ic(objSalesOrderRet.BillAddress.State.GetValue.ToString) & " invalid"
                            End If
                        Else
                            ErrorDescriptors &= "~~~Sales Order Bill To Providence: is missing"
                        End If
                        SQLInsertPart &= ",[BillCountry]"
                        fAppendString(SQLValues, ShipCountryLoopUp)
                    ' Outside the US and Canada the bill state, postal code and country are taken
                    ' unchecked, each only when present.
                    Case Else
                        If Not objSalesOrderRet.BillAddress.State Is Nothing Then
                            SQLInsertPart &= ",[BillState]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.State.GetValue.ToString))
                        End If

                        If Not objSalesOrderRet.BillAddress.PostalCode Is Nothing Then
                            SQLInsertPart &= ",[BillPostalCode]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.PostalCode.GetValue.ToString))
                        End If

                        If Not objSalesOrderRet.BillAddress.Country Is Nothing Then
                            SQLInsertPart &= ",[BillCountry]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.BillAddress.Country.GetValue.ToString))
                        End If

                End Select


            End If


            ' The bill address block is copied line by line without validation, like the ship
            ' block.
            If Not objSalesOrderRet.BillAddressBlock Is Nothing Then
                If Not objSalesOrderRet.BillAddressBlock.Addr1 Is Nothing Then
                    SQLInsertPart &= ",[BillAddrBlock1]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddressBlock.Addr1.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddressBlock.Addr2 Is Nothing Then
                    SQLInsertPart &= ",[BillAddrBlock2]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddressBlock.Addr2.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddressBlock.Addr3 Is Nothing Then
                    SQLInsertPart &= ",[BillAddrBlock3]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddressBlock.Addr3.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddressBlock.Addr4 Is Nothing Then
                    SQLInsertPart &= ",[BillAddrBlock4]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddressBlock.Addr4.GetValue.ToString))
                End If

                If Not objSalesOrderRet.BillAddressBlock.Addr5 Is Nothing Then
                    SQLInsertPart &= ",[BillAddrBlock5]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.BillAddressBlock.Addr5.GetValue.ToString))
                End If

            End If


            If Not objSalesOrderRet.PONumber Is Nothing Then
                SQLInsertPart &= ",[PONumber]"
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.PONumber.GetValue.ToString))
            End If


            ' Each Ref pair adds ListID and FullName independently, so a Ref carrying only one of
            ' them yields one column.
            If Not objSalesOrderRet.TermsRef Is Nothing Then
                If Not objSalesOrderRet.TermsRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[TermsRefListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.TermsRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.TermsRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[TermsRefName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.TermsRef.FullName.GetValue.ToString))
                End If
            End If

            If Not objSalesOrderRet.SalesRepRef Is Nothing Then
                If Not objSalesOrderRet.SalesRepRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[SalesRepRefListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.SalesRepRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.SalesRepRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[SalesRepRefName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.SalesRepRef.FullName.GetValue.ToString))
                End If
            End If

            ' Shipping columns are written only when the ship method and FOB form a pair that
            ' validateQBDataPair accepts under SHIPPING. A ship method with no FOB, or a rejected
            ' pair, writes none of ShipMethodListId, ShipMethodName or FOB and only adds a note.
            ' With no ShipMethodRef at all, nothing is checked or noted.
            If Not objSalesOrderRet.ShipMethodRef Is Nothing Then
                Dim validatedPair As String

                If objSalesOrderRet.FOB Is Nothing Then
                    ErrorDescriptors &= "~~~Sales Order ship type is missing"
                Else
                    validatedPair = validateQBDataPair("SHIPPING", ic(objSalesOrderRet.ShipMethodRef.FullName.GetValue.ToString), ic(objSalesOrderRet.FOB.GetValue.ToString))
                    If Not validatedPair = "BAD" Then
                        If Not objSalesOrderRet.ShipMethodRef.ListID Is Nothing Then
                            SQLInsertPart &= ",[ShipMethodListId]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.ShipMethodRef.ListID.GetValue.ToString))
                        End If
                        If Not objSalesOrderRet.ShipMethodRef.FullName Is Nothing Then
                            SQLInsertPart &= ",[ShipMethodName]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.ShipMethodRef.FullName.GetValue.ToString))
                        End If
                        If Not objSalesOrderRet.FOB Is Nothing Then
                            SQLInsertPart &= ",[FOB]"
                            fAppendString(SQLValues, ic(objSalesOrderRet.FOB.GetValue.ToString))
                        End If

                    Else
                        ErrorDescriptors &= "~~~Sales Order shipping Pair: Ship Via:" & ic(objSalesOrderRet.ShipMethodRef.FullName.GetValue.ToString) & "   with Ship Type:" & ic(objSalesOrderRet.FOB.GetValue.ToString) & " is invalid"
                    End If
                End If

            End If

            If Not objSalesOrderRet.ShipDate Is Nothing Then
                SQLInsertPart &= ",[ShipDate]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.ShipDate.GetValue.ToString)
            End If


            If Not objSalesOrderRet.Subtotal Is Nothing Then
                SQLInsertPart &= ",[Subtotal]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.Subtotal.GetValue.ToString)
            End If

            If Not objSalesOrderRet.ItemSalesTaxRef Is Nothing Then
                If Not objSalesOrderRet.ItemSalesTaxRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[ItemSalesTaxRefListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ItemSalesTaxRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.ItemSalesTaxRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[ItemSalesTaxRefName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ItemSalesTaxRef.FullName.GetValue.ToString))
                End If
            End If

            If Not objSalesOrderRet.SalesTaxPercentage Is Nothing Then
                SQLInsertPart &= ",[SalesTaxPercentage]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.SalesTaxPercentage.GetValue.ToString)
            End If

            If Not objSalesOrderRet.SalesTaxTotal Is Nothing Then
                SQLInsertPart &= ",[SalesTaxTotal]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.SalesTaxTotal.GetValue.ToString)
            End If

            If Not objSalesOrderRet.TotalAmount Is Nothing Then
                SQLInsertPart &= ",[TotalAmount]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.TotalAmount.GetValue.ToString)
            End If

            If Not objSalesOrderRet.CurrencyRef Is Nothing Then
                If Not objSalesOrderRet.CurrencyRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[CurrencyRefListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CurrencyRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.CurrencyRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[CurrencyName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CurrencyRef.FullName.GetValue.ToString))
                End If
            End If

            If Not objSalesOrderRet.ExchangeRate Is Nothing Then
                SQLInsertPart &= ",[ExchangeRate]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.ExchangeRate.GetValue.ToString)
            End If


            If Not objSalesOrderRet.TotalAmountInHomeCurrency Is Nothing Then
                ' The column name is spelled TotalAmontinHomeCurrency and must match the table's
                ' column exactly.
                SQLInsertPart &= ",[TotalAmontinHomeCurrency]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.TotalAmountInHomeCurrency.GetValue.ToString)
            End If

            ' Boolean flags go in as their ToString text, True or False.
            If Not objSalesOrderRet.IsManuallyClosed Is Nothing Then
                SQLInsertPart &= ",[IsManuallyClosed]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.IsManuallyClosed.GetValue.ToString)
            End If

            If Not objSalesOrderRet.IsFullyInvoiced Is Nothing Then
                SQLInsertPart &= ",[IsFullyInvoiced]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.IsFullyInvoiced.GetValue.ToString)
            End If

            If Not objSalesOrderRet.Memo Is Nothing Then
                SQLInsertPart &= ",[Memo]"
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.Memo.GetValue.ToString))
            End If

            If Not objSalesOrderRet.CustomerMsgRef Is Nothing Then
                If Not objSalesOrderRet.CustomerMsgRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[CustomerMsgRefListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CustomerMsgRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.CustomerMsgRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[CustomerMsgRefName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CustomerMsgRef.FullName.GetValue.ToString))
                End If
            End If

            If Not objSalesOrderRet.IsToBePrinted Is Nothing Then
                SQLInsertPart &= ",[IsToBePrinted]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.IsToBePrinted.GetValue.ToString)
            End If

            If Not objSalesOrderRet.IsToBeEmailed Is Nothing Then
                SQLInsertPart &= ",[IsToBeEmailed]"
                SQLValues = fAppendString(SQLValues, objSalesOrderRet.IsToBeEmailed.GetValue.ToString)
            End If


            If Not objSalesOrderRet.CustomerSalesTaxCodeRef Is Nothing Then
                If Not objSalesOrderRet.CustomerSalesTaxCodeRef.ListID Is Nothing Then
                    SQLInsertPart &= ",[CustomerSalesTaxCodeRefListId]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CustomerSalesTaxCodeRef.ListID.GetValue.ToString))
                End If
                If Not objSalesOrderRet.CustomerSalesTaxCodeRef.FullName Is Nothing Then
                    SQLInsertPart &= ",[CustomerSalesTaxCodeRefName]"
                    SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.CustomerSalesTaxCodeRef.FullName.GetValue.ToString))
                End If
            End If

            If Not objSalesOrderRet.Other Is Nothing Then
                SQLInsertPart &= ",[Other]"
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.Other.GetValue.ToString))
            End If

            If Not objSalesOrderRet.ExternalGUID Is Nothing Then
                SQLInsertPart &= ",[ExternalGUID]"
                SQLValues = fAppendString(SQLValues, ic(objSalesOrderRet.ExternalGUID.GetValue.ToString))
            End If

            ' ErrMsg is set only when at least one issue was recorded, so rows without issues
            ' leave it at the table's default.
            If Not ErrorDescriptors = "" Then
                SQLInsertPart &= ",[ErrMsg]"
                SQLValues = fAppendString(SQLValues, ErrorDescriptors)
            End If

            ' SQLValues begins with the closing parenthesis of the column list. Example: with only
            ' TxnId, EditSequence and TimeCreated present this yields Insert into tblSalesOrders
            ' ([TxnId],[EditSequence],[TimeCreated]) values (three values).
            Dim FullSQL As String = SQLInsertPart & SQLValues & ")"

            Try
                With vistaDBCommand
                    .CommandText = FullSQL
                    .ExecuteNonQuery()
                End With
                ' Details are written only after the header insert succeeds. No transaction wraps
                ' the two here, so a failing detail insert leaves the header row stored. A
                ' VistaDBException raised while writing details also reaches the handler below.
                InsertSODetailToLocal(objSalesOrderRet)

            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' ErrorId 250 is treated as a duplicate order. The user gets this MsgBox and then,
                ' through the callers' Catch blocks, a second message box.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateSalesOrderRecord: Duplicate sales Order detected. This indicates you probably are using more than a single quickbooks file.")
                    writeOutToLog(ex, False, "Duplicate Sales Order detected.")
                    Throw New ApplicationException("Duplicate Sales Order detected")
                Else
                    ' Logs the full header SQL, even when the failing statement was a detail
                    ' insert.
                    writeOutToLog(ex, False, FullSQL)
                    Throw New ApplicationException("Err in SalesOrderRecord: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try
        Catch ex As ApplicationException
            ' ApplicationExceptions raised above pass through unchanged, so they are not wrapped
            ' twice.
            Throw
        Catch ex As Exception
            ' Anything else, such as a NullReferenceException from a missing field, is logged and
            ' rethrown with its stack trace copied into the message text.
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateSalesOrderRecord: Sales Orders may be out of sync!" & vbCrLf _
                                           & ex.Message & vbCrLf & ex.StackTrace, ex)
        Finally
            vistaDBConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes one tblSalesOrderDetails row per QuickBooks line of the order. Rows are keyed by the
    ''' order's RefNumber plus a 1-based LineNumber taken from the line's position in the list.
    ''' Plain lines and group lines are handled separately; for a group only the group's own fields
    ''' are stored, not its component lines.
    ''' </summary>
    Public Sub InsertSODetailToLocal(ByVal objSalesOrderRet As ISalesOrderRet)

        Dim SQLInsertPart As String = ""
        Dim SQLValues As String = ""

        ' The connection opens lazily on the first row inserted, so an order with no lines never
        ' opens it. The Finally closes it either way.
        Dim vistaDBConnection As New VistaDB.Provider.VistaDBConnection(My.Settings.dsTmpFile)

        Dim vistaDBCommand As New VistaDB.Provider.VistaDBCommand


        Try
            ' Nothing here means the order came back without lines, and no detail rows are
            ' written.
            If Not objSalesOrderRet.ORSalesOrderLineRetList Is Nothing Then
                For i As Integer = 0 To objSalesOrderRet.ORSalesOrderLineRetList.Count - 1
                    SQLInsertPart = ""
                    Dim objORSalesOrderLineRet As IORSalesOrderLineRet = objSalesOrderRet.ORSalesOrderLineRetList.GetAt(i)

                    SQLInsertPart = "Insert into tblSalesOrderDetails ([RefNumber],[LineNumber]"
                    ' SQLValues is restarted for each line. A missing RefNumber is written as the
                    ' literal NULL. LineNumber is i + 1, so list positions 0, 1, 2 become 1, 2, 3,
                    ' and a skipped line still uses up its number.
                    SQLValues = ") values (" & If(objSalesOrderRet.RefNumber Is Nothing, "NULL", Q(ic(objSalesOrderRet.RefNumber.GetValue.ToString))) & "," & i + 1

                    If Not objORSalesOrderLineRet.SalesOrderLineRet Is Nothing Then

                        ' TxnLineID is tested with IsEmpty rather than with a Nothing check.
                        If Not objORSalesOrderLineRet.SalesOrderLineRet.TxnLineID.IsEmpty Then
                            SQLInsertPart &= ",[TxnLineId]"
                            SQLValues = fAppendString(SQLValues, ic(objORSalesOrderLineRet.SalesOrderLineRet.TxnLineID.GetValue.ToString))
                        End If

                        ' A line without an item reference is skipped entirely: Continue For moves
                        ' on before any insert, and its LineNumber is left unused.
                        If objORSalesOrderLineRet.SalesOrderLineRet.ItemRef Is Nothing Then Continue For
                        If Not objORSalesOrderLineRet.SalesOrderLineRet.ItemRef.ListID Is Nothing Then
                            SQLInsertPart &= ",[ItemRefListId]"
                            SQLValues = fAppendString(SQLValues, ic(objORSalesOrderLineRet.SalesOrderLineRet.ItemRef.ListID.GetValue.ToString))
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineRet.ItemRef.FullName Is Nothing Then
                            SQLInsertPart &= ",[ItemRefName]"
                            SQLValues = fAppendString(SQLValues, ic(objORSalesOrderLineRet.SalesOrderLineRet.ItemRef.FullName.GetValue.ToString))
                        End If


                        ' The description passes through ic twice, once when it is read and again
                        ' when it is appended.
                        If Not objORSalesOrderLineRet.SalesOrderLineRet.Desc Is Nothing Then
                            Dim strDescription As String = ""
                            strDescription = ic(objORSalesOrderLineRet.SalesOrderLineRet.Desc.GetValue.ToString)
                            SQLInsertPart &= ",[Desc]"
                            SQLValues = fAppendString(SQLValues, ic(strDescription))
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineRet.Quantity Is Nothing Then
                            SQLInsertPart &= ",[Quantity]"
                            ' Quantity, rates, amounts and line flags are appended directly as
                            ' their unquoted ToString text, unlike the text fields above.
                            SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineRet.Quantity.GetValue.ToString
                        End If


                        ' ORRate holds either a Rate or a RatePercent, and each goes to its own
                        ' column only when present.
                        If Not objORSalesOrderLineRet.SalesOrderLineRet.ORRate Is Nothing Then
                            If Not objORSalesOrderLineRet.SalesOrderLineRet.ORRate.Rate Is Nothing Then
                                SQLInsertPart &= ",[Rate]"
                                SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineRet.ORRate.Rate.GetValue.ToString
                            End If
                            If Not objORSalesOrderLineRet.SalesOrderLineRet.ORRate.RatePercent Is Nothing Then
                                SQLInsertPart &= ",[RatePercent]"
                                SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineRet.ORRate.RatePercent.GetValue.ToString
                            End If
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineRet.Amount Is Nothing Then
                            SQLInsertPart &= ",[Amount]"
                            SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineRet.Amount.GetValue.ToString
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineRet.InventorySiteLocationRef Is Nothing Then
                            If Not objORSalesOrderLineRet.SalesOrderLineRet.InventorySiteLocationRef.ListID Is Nothing Then
                                SQLInsertPart &= ",[InventorySiteRefListId]"
                                ' These two values are wrapped in Q directly instead of going
                                ' through fAppendString.
                                SQLValues &= "," & Q(ic(objORSalesOrderLineRet.SalesOrderLineRet.InventorySiteLocationRef.ListID.GetValue.ToString))
                            End If

                            If Not objORSalesOrderLineRet.SalesOrderLineRet.InventorySiteLocationRef.FullName Is Nothing Then
                                SQLInsertPart &= ",[InventorySiteRefName]"
                                SQLValues &= "," & Q(ic(objORSalesOrderLineRet.SalesOrderLineRet.InventorySiteLocationRef.FullName.GetValue.ToString))
                            End If
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineRet.Invoiced Is Nothing Then
                            SQLInsertPart &= ",[Invoiced]"
                            SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineRet.Invoiced.GetValue.ToString
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineRet.IsManuallyClosed Is Nothing Then
                            SQLInsertPart &= ",[IsManuallyClosed]"
                            SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineRet.IsManuallyClosed.GetValue.ToString
                        End If

                        ' Completes the statement inside SQLInsertPart itself, which the insert
                        ' step below then runs.
                        SQLInsertPart = SQLInsertPart & SQLValues & ")"

                    ElseIf Not objORSalesOrderLineRet.SalesOrderLineGroupRet Is Nothing Then

                        If Not objORSalesOrderLineRet.SalesOrderLineGroupRet.TxnLineID.IsEmpty Then
                            SQLInsertPart &= ",[TxnLineId]"
                            SQLValues = fAppendString(SQLValues, ic(objORSalesOrderLineRet.SalesOrderLineGroupRet.TxnLineID.GetValue.ToString))
                        End If

                        ' A group without an ItemGroupRef is skipped like a plain line without an
                        ' ItemRef. Its ListID and FullName go into the same ItemRefListId and
                        ' ItemRefName columns that plain lines use.
                        If objORSalesOrderLineRet.SalesOrderLineGroupRet.ItemGroupRef Is Nothing Then Continue For
                        If Not objORSalesOrderLineRet.SalesOrderLineGroupRet.ItemGroupRef.ListID Is Nothing Then
                            SQLInsertPart &= ",[ItemRefListId]"
                            SQLValues = fAppendString(SQLValues, ic(objORSalesOrderLineRet.SalesOrderLineGroupRet.ItemGroupRef.ListID.GetValue.ToString))
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineGroupRet.ItemGroupRef.FullName Is Nothing Then
                            SQLInsertPart &= ",[ItemRefName]"
                            SQLValues = fAppendString(SQLValues, ic(objORSalesOrderLineRet.SalesOrderLineGroupRet.ItemGroupRef.FullName.GetValue.ToString))
                        End If


                        If Not objORSalesOrderLineRet.SalesOrderLineGroupRet.Desc Is Nothing Then
                            Dim strDescription As String = ""
                            strDescription = ic(objORSalesOrderLineRet.SalesOrderLineGroupRet.Desc.GetValue.ToString)
                            SQLInsertPart &= ",[Desc]"
                            SQLValues = fAppendString(SQLValues, ic(strDescription))
                        End If

                        If Not objORSalesOrderLineRet.SalesOrderLineGroupRet.Quantity Is Nothing Then
                            SQLInsertPart &= ",[Quantity]"
                            SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineGroupRet.Quantity.GetValue.ToString
                        End If

                        ' The group's TotalAmount is stored in the Amount column. Groups get no
                        ' rate, site or invoiced columns here.
                        If Not objORSalesOrderLineRet.SalesOrderLineGroupRet.TotalAmount Is Nothing Then
                            SQLInsertPart &= ",[Amount]"
                            SQLValues &= "," & objORSalesOrderLineRet.SalesOrderLineGroupRet.TotalAmount.GetValue.ToString
                        End If

                        SQLInsertPart = SQLInsertPart & SQLValues & ")"

                    End If

                    If Not SQLInsertPart = "" Then

                        Try
                            ' Opens the connection on the first insert and reuses it for later
                            ' lines of the same order.
                            If vistaDBConnection.State <> System.Data.ConnectionState.Open Then vistaDBConnection.Open()
                            vistaDBCommand.Connection = vistaDBConnection

                            With vistaDBCommand
                                .CommandText = SQLInsertPart
                                .ExecuteNonQuery()
                            End With
                        Catch ex As Exception
                            ' Logs the failing line's SQL and rethrows the original exception. If
                            ' it is a VistaDBException, the header's handler in
                            ' InsertSOHeaderToLocal receives it next.
                            writeOutToLog(ex, True, SQLInsertPart)
                            Throw
                        End Try

                    End If

                Next

            End If
        Catch ex As ApplicationException
            Throw
        Finally
            vistaDBConnection.Close()
        End Try
    End Sub

    Public Sub PutSalesOrderRsIn_Database(ByVal salesOrderRet As ISalesOrderRet, ByVal bexported As Boolean)
        Try
            Dim fieldnames As String = ""
            Dim FieldValues As String = ""
            ' For an order that is not manually closed, only those marked to be printed and not
            ' fully invoiced go on to build fields; the others return without executing anything.
            ' IsManuallyClosed, IsToBePrinted and IsFullyInvoiced are read without Nothing checks,
            ' so a missing flag raises an exception that the Catch turns into an
            ' ApplicationException.
            If salesOrderRet.IsManuallyClosed.GetValue = False Then

                If salesOrderRet.IsToBePrinted.GetValue = False Then
                    Exit Sub
                End If
                If salesOrderRet.IsFullyInvoiced.GetValue = True Then
                    Exit Sub
                End If
                ' Field names and values are gathered as two parallel comma-separated strings.
                fieldnames = "TxnId"
                FieldValues = Q(ic(salesOrderRet.TxnID.GetValue.ToString))
                fieldnames &= ",EditSequence"
                FieldValues &= "," & Q(ic(salesOrderRet.EditSequence.GetValue))

                fieldnames &= ",CustomerFullName"
                FieldValues &= "," & Q(ic(salesOrderRet.CustomerRef.FullName.GetValue))

                fieldnames &= ",TxnDate"
                FieldValues &= "," & Q(CStr(salesOrderRet.TxnDate.GetValue))

                If Not salesOrderRet.RefNumber Is Nothing Then
                    fieldnames &= ",TxnDate"
                    FieldValues &= "," & Q(ic(salesOrderRet.RefNumber.GetValue))
                End If
            End If

            Call ExecuteSqlinTempDB("Insert into ???? " & fieldnames & FieldValues, "default")
        Catch ex As Exception
            ' Logs with a fixed text and rethrows only the message; the original exception and
            ' stack trace are not attached.
            writeOutToLog(ex, True, "93:Failure while geting response from QuickBooks.")
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sends a SalesOrderMod that changes only IsToBePrinted on one order. QuickBooks compares
    ''' EditSequence with the order's current value, so the caller must pass the EditSequence it
    ''' last read. A stale value is rejected and reported through the error dialog below, not as an
    ''' exception.
    ''' </summary>
    Public Sub UpdateSalesOrdersInQuickBooks(ByVal txnid As String, ByVal EditSequence As String, ByVal btoPrint As Boolean)
        ' The request is built outside the Try, so a failure while creating it reaches the caller
        ' unchanged.
        Dim myMsgSetRequest As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
        Try
            Dim responseList As IResponse = Nothing
            Dim itemQueryRq As ISalesOrderMod = myMsgSetRequest.AppendSalesOrderModRq()
            itemQueryRq.TxnID.SetValue(txnid)
            itemQueryRq.EditSequence.SetValue(EditSequence)
            itemQueryRq.IsToBePrinted.SetValue(btoPrint)

            ' Only the response XML is logged for this request.
            Dim myMsgSetResponse As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(myMsgSetRequest)
            Call WriteXMLtoLogDirectory(myMsgSetResponse.ToXMLString, "msgset_response.xml")
            If Not QBFunctions.CheckQBResponseForErrors(myMsgSetResponse, mQBFunctions.MyQuickBooksCountry, responseList) Then
                Dim responseStatusCode As Integer = responseList.StatusCode
                Dim responseStatusMessage As String = responseList.StatusMessage
                Dim responseStatusSeverity As String = responseList.StatusSeverity

                ' A QuickBooks error is shown in a modal dialog, and then the method returns
                ' normally, so the caller cannot tell from the outcome that the update failed.
                If responseStatusCode <> 0 Then
                    Dim frmError As New ErrorMessage
                    frmError.imgErrortype.Image = My.Resources.imgError
                    frmError.lblHeader.Text = "Darn, it seems QuickBooks didn't like our request to update this item. " & vbCrLf & " QB returned status= " & responseStatusSeverity
                    frmError.txtErrorMessage.Text = "Error code#: " & responseStatusCode.ToString & vbCrLf & responseStatusMessage
                    frmError.ShowDialog()
                    frmError.Dispose()
                End If

            End If
        Catch ex As ApplicationException
            ' An ApplicationException is logged and swallowed. Any other exception is logged and
            ' rethrown as an ApplicationException that carries only its message.
            writeOutToLog(ex, True, "90:Failure while getting response from QuickBooks.")
        Catch ex As Exception
            writeOutToLog(ex, True, "93:Failure while geting response from QuickBooks.")
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
