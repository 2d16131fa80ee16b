' Copies QuickBooks item groups into the tblItemGroups and tblItemGroupLine tables of a VistaDB
' database, showing progress on a shared multi-step status form. updateListofItemGroups sends an
' item group query through the QBFunctions session and pages through the results with the
' QuickBooks iterator, passing each batch to ParseItemGroupsQueryRq. That method opens one
' database connection per batch, advances the progress bar and calls UpdateItemGroupRecords for
' each group, which replaces the group's header row and all of its line rows. Cancel and
' data-error states live in two flags that the parser sets and the paging loop reads between
' batches.
Imports QBFC13Lib
Imports VistaDB.Provider
Imports VistaDB.Diagnostic
Public Class QBItemGroups
    Dim mQBSession As QBSessionManager
    Dim mQBFunctions As QBFunctions
    ''' <summary>
    ''' Set to True by ParseItemGroupsQueryRq when the status form reports a cancel;
    ''' updateListofItemGroups checks it after each batch to stop asking QuickBooks for more pages.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Starts True and is cleared in ParseItemGroupsQueryRq's error handlers; the per-record loop
    ''' there leaves the batch early once it reads False.
    ''' </summary>
    Private IsDataOK As Boolean = True
    Dim mMultistepStatus As frmMultiStepStatus
    ''' <summary>
    ''' Batch size taken from settings: it is sent as MaxReturned on each page and also used to
    ''' estimate the total record count for the progress bar.
    ''' </summary>
    Public iterationNumber As Integer = My.Settings.IterationCount

    Public Sub setIsCanceled(ByVal input As Boolean)
        Me.IsCanceled = input
    End Sub

    Public Function getIsCanceled() As Boolean
        getIsCanceled = Me.IsCanceled
    End Function

    Public Sub setIsDataOK(ByVal input As Boolean)
        Me.IsDataOK = input
    End Sub

    Public Function getIsDataOK() As Boolean
        getIsDataOK = Me.IsDataOK
    End Function

    ''' <summary>
    ''' Keeps references to the caller's QBFunctions and status form rather than copies, so the
    ''' session and the cancel button seen here are the ones the caller owns.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)

        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus
    End Sub

    ''' <summary>
    ''' An empty strModifiedFromdatetime means no date filter; any other text goes through
    ''' DateTime.Parse, so text that cannot be parsed throws, is logged by the outer handler and is
    ''' rethrown.
    ''' </summary>
    Public Sub updateListofItemGroups(Optional ByVal strModifiedFromdatetime As String = "")
        Dim requestMsgSet As IMsgSetRequest
        Dim responseMsgSet As IMsgSetResponse


        Try

            'Set up the IMsgSetRequest object
            requestMsgSet = mQBFunctions.SetRequestObject(True, 13, 0)

            'Create the request object
            Dim oItemGroupQueryRq As IItemGroupQuery
            ' One query object is reused for every page; only its iterator fields are changed
            ' before each resend in the loop below.
            oItemGroupQueryRq = requestMsgSet.AppendItemGroupQueryRq

            'Always pulls inactive and active records.

            If strModifiedFromdatetime <> "" Then oItemGroupQueryRq.ORListQuery.ListFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime), False)

            'iterator MUST be enabled because otherwise it may crash.  iterator can be set to START or CONTINUE
            oItemGroupQueryRq.iterator.SetValue(ENiterator.itStart)

            'MapQBListObjectMaxReturned - s/b very 20 (tested multiple values and it has to be under 512 to work properly in 2013.  the value 995 works btw)
            oItemGroupQueryRq.ORListQuery.ListFilter.MaxReturned.SetValue(iterationNumber)

            'Query QBFC to do the work
            responseMsgSet = mQBFunctions.QBConnection.DoRequests(requestMsgSet)

            ' iteratorCnt counts records already handed to the parser and becomes the starting
            ' progress value for the next batch; MaxCnt is the estimated total, fixed from the
            ' first batch that returns records.
            Dim iteratorCnt As Integer = 0
            Dim MaxCnt As Integer = 0
            Do
                'Get the response from the message set
                Dim qbResponse As IResponse = Nothing
                ' In the error branch only code 1 ends the import, marking the step complete with
                ' no data; code 0 falls through to the paging check at the bottom of the loop, and
                ' any other code is thrown.
                If QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, qbResponse) = False Then
                    'We have an error of some sort.  Check out IStatus for more information
                    'This function checks a specific set of return codes that are safe to continue after (an OK return code and some warning return codes).
                    'If the status code returned is not on that list, the function throws an exception
                    Dim statusCode As Integer = qbResponse.StatusCode
                    Dim statusMessage As String = qbResponse.StatusMessage
                    Dim statusSeverity As String = qbResponse.StatusSeverity

                    'Status code examples for multi-currency
                    ' 3000 = the QB or QBPOS file is not multicurrency.  You don't pass in a currency
                    '        ref, and the currency ref you passed in doesn't exist

                    Select Case statusCode
                        Case 1 'No results
                            mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                            Exit Sub
                        Case 0 'OK
                        Case Else
                            Throw New Exception("Err in updateListofItemGroups: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                                            "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                                            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                                            "StatusSeverity: " & statusSeverity)
                    End Select
                Else
                    Try
                        Select Case qbResponse.Type.GetValue
                            Case ENResponseType.rtItemGroupQueryRs
                                Dim oItemGroupRetList As IItemGroupRetList
                                oItemGroupRetList = qbResponse.Detail
                                ' Worked example with iterationNumber 20: a first page of 20
                                ' records with 35 remaining gives MaxCnt 55; a first page of only
                                ' 7 records gives MaxCnt 7. Later pages skip this because MaxCnt
                                ' is no longer zero.
                                If MaxCnt = 0 Then
                                    If oItemGroupRetList.Count < iterationNumber Then
                                        MaxCnt = oItemGroupRetList.Count
                                    Else
                                        MaxCnt = qbResponse.iteratorRemainingCount + iterationNumber
                                    End If
                                End If
                                ParseItemGroupsQueryRq(oItemGroupRetList, iteratorCnt, MaxCnt)
                                ' Advances by the actual page size, so the next batch's progress
                                ' starts where this one ended (0, then 20, then 40 in the example
                                ' above).
                                iteratorCnt += oItemGroupRetList.Count
                        End Select
                    Catch ex As Exception
                        ' Logs at this level before rethrowing; the outer handler logs the same
                        ' exception again and also writes it to the application log.
                        writeOutToLog(ex)
                        Throw
                    End Try
                End If


                'post some cleanup
                If qbResponse.iteratorRemainingCount <= 0 OrElse getIsCanceled() Then
                    ' Leaves the loop when QuickBooks reports nothing left to fetch or when the
                    ' parser has seen a cancel.
                    Exit Do
                Else
                    ' Continuing needs both the iterator ID from the last response and itContinue;
                    ' the same request set is then resent to fetch the next page.
                    oItemGroupQueryRq.iteratorID.SetValue(qbResponse.iteratorID)
                    oItemGroupQueryRq.iterator.SetValue(ENiterator.itContinue)
                    responseMsgSet = mQBFunctions.QBConnection.DoRequests(requestMsgSet)
                End If
            Loop

        Catch ex As Exception
            writeOutToLog(ex)

            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Called once per page. iteratorCnt is the number of records processed before this page and
    ''' maxCnt the estimated total, both used only for the progress display.
    ''' </summary>
    Public Sub ParseItemGroupsQueryRq(ByVal objListofItemGroups As IItemGroupRetList, ByVal iteratorCnt As Integer, ByVal maxCnt As Integer)
        'Go through all the Item Groups returned
        Dim mdiStatus As New frmStatus
        ' A new connection is opened for each batch and shared by every record written in it; the
        ' Finally block closes it on every exit path, including the early Exit Sub returns.
        Dim cn As New VistaDBConnection()
        cn.ConnectionString = My.Settings.dsInformationWarehouse
        ' The bar counts zero-based record positions, so a total of 55 gives a maximum of 54; a
        ' total of zero stays zero.
        If maxCnt > 0 Then maxCnt = maxCnt - 1

        Try
            cn.Open()
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = iteratorCnt
            mMultistepStatus.MyProgressBar.Maximum = maxCnt
            mMultistepStatus.lblMaximumRecord.Text = maxCnt
            ' Starting at iteratorCnt makes the bar carry on from the previous batch instead of
            ' restarting at zero.
            mMultistepStatus.MyProgressBar.Value = iteratorCnt
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting Item Groups Information"
            mMultistepStatus.Refresh()
            ' Go through all the returned item group elements
            For i As Integer = 0 To (objListofItemGroups.Count - 1)
                Dim objItemGroupRecordRet As IItemGroupRet = objListofItemGroups.GetAt(i)
                If Not (objItemGroupRecordRet Is Nothing) Then
                    UpdateItemGroupRecords(objItemGroupRecordRet, cn)
                    ' Stops the rest of the batch once the data flag is False, leaving later
                    ' records unwritten.
                    If getIsDataOK() = False Then
                        Exit Sub
                    End If
                End If

                'Update the progress indicator
                mMultistepStatus.MyProgressBar.PerformStep()
                ' Shows the zero-based position of the record just written within the whole
                ' import, such as 20 for the first record of the second page of 20.
                mMultistepStatus.CurrentRecordNumber.Text = i + iteratorCnt
                mMultistepStatus.Refresh()
                ' Lets the form process pending messages so a click on its cancel button can be
                ' seen by the check that follows.
                System.Windows.Forms.Application.DoEvents()
                If mMultistepStatus.getIsCanceled = True Then
                    setIsCanceled(True)
                    Exit Sub
                End If
                objItemGroupRecordRet = Nothing
            Next
            cn.Close()
            Exit Sub

        Catch ex As ApplicationException
            ' Both handlers clear IsDataOK before rethrowing; ApplicationException comes from
            ' UpdateItemGroupRecords with its message already built and is logged with the extra
            ' True flag.
            setIsDataOK(False)
            writeOutToLog(ex, True)
            Throw
        Catch ex As Exception
            setIsDataOK(False)
            writeOutToLog(ex)

            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)

            Throw
        Finally
            cn.Close()
            mdiStatus.Close()
            mdiStatus.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces one group in the database: its header row is deleted and reinserted keyed on ListID
    ''' and the active file GUID, then all of its line rows are deleted and reinserted from
    ''' ItemGroupLineList. Groups with no ListID are skipped.
    ''' </summary>
    Public Sub UpdateItemGroupRecords(ByVal objItemGroupRecordRet As IItemGroupRet, ByVal cn As VistaDBConnection)

        Dim sSQL As String = ""
        Dim sValueSQL As String = ""
        Dim cmd As New VistaDBCommand
        Dim gActiveFileGuid As String = ""

        If Not (objItemGroupRecordRet.ListID Is Nothing) Then
            cmd.Connection = cn
            ' The same GUID is used for the deletes and inserts below, so each company file's rows
            ' are replaced separately.
            gActiveFileGuid = getActiveGuid()
            cmd.CommandText = "Delete from tblItemGroups where " & _
                              "[ItemGroupListId] = @ItemGroupListId and " & _
                              "ActiveFileGUID = @ActiveFileGUID"
            cmd.Parameters.AddWithValue("@ItemGroupListId", objItemGroupRecordRet.ListID.GetValue.ToString)
            cmd.Parameters.AddWithValue("@ActiveFileGUID", gActiveFileGuid)
            ' This delete runs outside the Try blocks below, so its failures reach the caller as
            ' ordinary exceptions rather than wrapped ApplicationExceptions.
            cmd.ExecuteNonQuery()
            ' Parameters are cleared after every statement; AppendParameter numbers new parameters
            ' from the current count, so clearing keeps names matching the text being built.
            cmd.Parameters.Clear()
            Try
                sSQL = "Insert into tblItemGroups " & _
                                  "([ItemGroupListId],[ActiveFileGUID],[EditSequence],[IsActive]"
                sValueSQL = ") values (@ItemGroupListId,@ActiveFileGUID,@EditSequence,@IsActive"
                cmd.Parameters.AddWithValue("@ItemGroupListId", objItemGroupRecordRet.ListID.GetValue.ToString)
                cmd.Parameters.AddWithValue("@ActiveFileGUID", gActiveFileGuid)
                ' EditSequence and IsActive are read without the Nothing checks given to the
                ' optional fields below.
                cmd.Parameters.AddWithValue("@EditSequence", objItemGroupRecordRet.EditSequence.GetValue.ToString)
                cmd.Parameters.AddWithValue("@IsActive", objItemGroupRecordRet.IsActive.GetValue)

                'Optional Fields
                If Not (objItemGroupRecordRet.Name Is Nothing) Then
                    sSQL = sSQL & ",[Name]"
                    ' Column list and value list grow together, so the order of these blocks fixes
                    ' which column each numbered parameter fills; the first optional value here
                    ' becomes @p4 after the four fixed parameters.
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.Name.GetValue.ToString)
                End If

                'Optional Fields
                If Not (objItemGroupRecordRet.TimeCreated Is Nothing) Then
                    sSQL = sSQL & ",[TimeCreated]"
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.TimeCreated.GetValue.ToString)
                End If

                'Optional Fields
                If Not (objItemGroupRecordRet.TimeModified Is Nothing) Then
                    sSQL = sSQL & ",[TimeModified]"
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.TimeModified.GetValue.ToString)
                End If

                'Optional Fields
                If Not (objItemGroupRecordRet.BarCodeValue Is Nothing) Then
                    sSQL = sSQL & ",[BarCodeValue]"
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.BarCodeValue.GetValue.ToString)
                End If

                'Optional Fields
                If Not (objItemGroupRecordRet.ItemDesc Is Nothing) Then
                    sSQL = sSQL & ",[ItemDesc]"
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.ItemDesc.GetValue.ToString)
                End If

                'Optional Fields
                If Not (objItemGroupRecordRet.UnitOfMeasureSetRef Is Nothing) Then
                    'UOM LIST ID
                    If Not (objItemGroupRecordRet.UnitOfMeasureSetRef.ListID Is Nothing) Then
                        sSQL = sSQL & ",[UOMListId]"
                        sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.UnitOfMeasureSetRef.ListID.GetValue.ToString)
                    End If
                    If Not (objItemGroupRecordRet.UnitOfMeasureSetRef.FullName Is Nothing) Then
                        sSQL = sSQL & ",[UOMFullName]"
                        sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.UnitOfMeasureSetRef.FullName.GetValue.ToString)
                    End If
                End If


                'Optional Fields
                If Not (objItemGroupRecordRet.IsPrintItemsInGroup Is Nothing) Then
                    sSQL = sSQL & ",[IsPrintItemsInGroup]"
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.IsPrintItemsInGroup.GetValue.ToString)
                End If

                'Optional Fields
                If Not (objItemGroupRecordRet.SpecialItemType Is Nothing) Then
                    sSQL = sSQL & ",[SpecialItemType]"
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.SpecialItemType.GetValue.ToString)
                End If

                'Optional Fields
                If Not (objItemGroupRecordRet.ExternalGUID Is Nothing) Then
                    sSQL = sSQL & ",[ExternalGUID]"
                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupRecordRet.ExternalGUID.GetValue.ToString)
                End If

                ' Joins the column list and the value list into one statement, such as "Insert
                ' into tblItemGroups ([ItemGroupListId],...,[Name]) values
                ' (@ItemGroupListId,...,@p4)".
                sSQL = sSQL & sValueSQL & ")"

                Try
                    'Execute the insert
                    cmd.CommandText = sSQL
                    cmd.ExecuteNonQuery()
                    cmd.Parameters.Clear()

                    sSQL = ""
                    sSQL = ""
                    sValueSQL = ""

                    'Now work on the children of ItemGroupRet
                    '   ItemGroupLine*
                    cmd.CommandText = "Delete from tblItemGroupLine where " & _
                                      "[ItemGroupListId] = @ItemGroupListId and " & _
                                      "ActiveFileGUID = @ActiveFileGUID"
                    cmd.Parameters.AddWithValue("@ItemGroupListId", objItemGroupRecordRet.ListID.GetValue.ToString)
                    cmd.Parameters.AddWithValue("@ActiveFileGUID", gActiveFileGuid)
                    cmd.ExecuteNonQuery()
                    cmd.Parameters.Clear()

                    ' Because the old lines were already deleted above, a group whose line list is
                    ' Nothing ends with no rows in tblItemGroupLine.
                    If Not (objItemGroupRecordRet.ItemGroupLineList Is Nothing) Then
                        For j As Integer = 0 To (objItemGroupRecordRet.ItemGroupLineList.Count - 1)
                            sSQL = "Insert into tblItemGroupLine " & _
                                              "([ItemGroupListId],[ActiveFileGUID]"
                            sValueSQL = ") values (@ItemGroupListId,@ActiveFileGUID"
                            ' Each line starts with two fixed parameters, so its first optional
                            ' value is named @p2.
                            cmd.Parameters.AddWithValue("@ItemGroupListId", objItemGroupRecordRet.ListID.GetValue.ToString)
                            cmd.Parameters.AddWithValue("@ActiveFileGUID", gActiveFileGuid)
                            Dim objItemGroupLine As IItemGroupLine = objItemGroupRecordRet.ItemGroupLineList.GetAt(j)
                            If Not (objItemGroupLine.ItemRef Is Nothing) Then
                                If Not (objItemGroupLine.ItemRef.ListID Is Nothing) Then
                                    sSQL = sSQL & ",[ItemGroupLineListId]"
                                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupLine.ItemRef.ListID.GetValue.ToString)
                                End If
                                If Not (objItemGroupLine.ItemRef.FullName Is Nothing) Then
                                    sSQL = sSQL & ",[FullName]"
                                    sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupLine.ItemRef.FullName.GetValue.ToString)
                                End If
                            End If

                            If Not (objItemGroupLine.Quantity Is Nothing) Then
                                sSQL = sSQL & ",[Quantity]"
                                sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupLine.Quantity.GetValue.ToString)
                            End If

                            If Not (objItemGroupLine.UnitOfMeasure Is Nothing) Then
                                sSQL = sSQL & ",[UOM]"
                                sValueSQL = AppendParameter(cmd, sValueSQL, objItemGroupLine.UnitOfMeasure.GetValue.ToString)
                            End If

                            sSQL = sSQL & sValueSQL & ")"

                            cmd.CommandText = sSQL
                            cmd.ExecuteNonQuery()
                            cmd.Parameters.Clear()

                            sSQL = ""
                            sSQL = ""
                            sValueSQL = ""

                        Next
                    End If

                Catch ex As VistaDBException
                    ' Error 250 is treated as a duplicate row; it is turned into an
                    ' ApplicationException that the handler below rethrows untouched, so the
                    ' caller sees this message and not the generic wrapper.
                    If ex.ErrorId = 250 Then
                        MsgBox("Err in UpdateItemGroupRecords: Duplicate InventoryGroup records detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your InventoryGroup mappings and then refresh again")
                        writeOutToLog(ex, False, "Duplicate UpdateItemGroupRecords detected.")
                        Throw New ApplicationException("Duplicate UpdateItemGroupRecords detected")
                    Else
                        ' sSQL is logged here; when the line inserts fail it holds the statement
                        ' that failed.
                        writeOutToLog(ex, False, sSQL)
                        Throw New ApplicationException("Err in UpdateItemGroupRecords: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                    End If
                End Try


            Catch ex As ApplicationException
                ' Lets ApplicationExceptions raised above pass unchanged, while any other failure
                ' is logged and wrapped with the out-of-sync message.
                Throw
            Catch ex As Exception
                writeOutToLog(ex)
                Throw New ApplicationException("Err in UpdateItemGroupRecords: The update Item Group program failed so the ItemGroup List may be out of sync!" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, ex)

            End Try
        End If

    End Sub

    Private Function AppendParameter(ByVal cmd As VistaDBCommand, ByVal sValueSQL As String, ByVal value As Object) As String
        Dim parameterName As String = "@p" & cmd.Parameters.Count
        cmd.Parameters.AddWithValue(parameterName, value)
        Return sValueSQL & "," & parameterName
    End Function

End Class
