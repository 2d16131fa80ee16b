Option Explicit On
Imports ElveNix
Imports Intuit.Ipp.Data
Imports VistaDB.Provider

''' <summary>
''' Copies the inventory site list and the inventory assembly item list out of the QuickBooks
''' session held by the QBFunctions passed in, and rewrites the matching rows of the VistaDB
''' warehouse tables, reporting progress on the shared multi-step status form as it goes.
''' </summary>
Public Class QBItemInventoryManagement

    ''' <summary>
    ''' Taken from lQBFunctions.QBConnection in the constructor, but the query methods below send
    ''' their requests through mQBFunctions.QBConnection rather than through this field.
    ''' </summary>
    Private mQBSession As QBFC13Lib.QBSessionManager
    Private mQBFunctions As QBFunctions
    ''' <summary>
    ''' Set to True only when the status form reports that the user pressed cancel during a parse
    ''' loop. Callers read it through getIsCanceled after a list method returns to tell a cancelled
    ''' run from a finished one.
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Starts True and is cleared by ParseItemInventorySiteQueryRq when a site write throws. That
    ''' loop also checks it after each record and stops early once it is False. The assembly methods
    ''' neither set nor read it.
    ''' </summary>
    Private IsDataOK As Boolean = True
    ''' <summary>
    ''' The status form is owned by the caller. Every parse method writes to its progress bar and
    ''' labels, so it must stay open for as long as this object is used.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus
    ''' <summary>
    ''' Read from settings once, when the object is created. It is the page size for the assembly
    ''' iterator and also feeds the first-page estimate of the total record count. It is public, so
    ''' a caller can change it before starting a query.
    ''' </summary>
    Public iterationNumber As Integer = My.Settings.IterationCount

    ''' <summary>
    ''' Lets the caller clear a previous cancellation before reusing the same instance for another
    ''' list.
    ''' </summary>
    Public Sub setIsCanceled(c As Boolean)
        IsCanceled = c
    End Sub
    Public Function getIsCanceled() As Boolean

        getIsCanceled = IsCanceled

    End Function
    ''' <summary>
    ''' Lets the caller reset the data flag before a new run, since nothing inside the class sets it
    ''' back to True.
    ''' </summary>
    Public Sub setIsDataOK(d As Boolean)
        IsDataOK = d
    End Sub
    Public Function getIsDataOK() As Boolean

        getIsDataOK = IsDataOK

    End Function
    ''' <summary>
    ''' Keeps references to both arguments and never copies them, so the session and the status form
    ''' seen here are the same objects the caller holds.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus
    End Sub

    ''' <summary>
    ''' Sends one inventory site query and stores every returned site. An empty
    ''' strModifiedFromdatetime means no date filter. Any other value goes through DateTime.Parse,
    ''' so text that cannot be parsed throws FormatException before a request is sent.
    ''' </summary>
    Public Sub updateListofInventorySites(Optional strModifiedFromdatetime As String = "")
        ' The message set built by SetRequestObject is used for a single request, with no
        ' iterator, so all sites come back in one response.
        Dim qbInventorySite As QBFC13Lib.IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
        Dim objInventorySiteQueryRq As QBFC13Lib.IInventorySiteQuery = qbInventorySite.AppendInventorySiteQueryRq()

        If strModifiedFromdatetime <> "" Then
            ' Restricts the query to sites modified on or after the parsed date, which lets a
            ' refresh fetch only recent changes.
            objInventorySiteQueryRq.ORInventorySiteQuery.InventorySiteFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime), False)
        End If


        ' Runs the request synchronously on the open QuickBooks connection; the call blocks until
        ' the full response set is returned.
        Dim responseMsgSet As QBFC13Lib.IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(qbInventorySite)
        Dim item As QBFC13Lib.IResponse = Nothing
        ' CheckQBResponseForErrors receives item as Nothing. Both branches below read item
        ' afterwards, so the call is relied on to fill it with the response whose status or detail
        ' is used.
        If Not QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, item) Then
            Dim statusCode As Integer = item.StatusCode
            Dim statusMessage As String = item.StatusMessage
            Dim statusSeverity As String = item.StatusSeverity
            ' Status 1 is treated as an empty result: the step is marked complete and no rows are
            ' touched. 3250 is logged as the feature being off and also completes the step. Any
            ' other nonzero code throws. A zero code reaching this branch does nothing.
            If (statusCode = 1) Then
                mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
            ElseIf (statusCode = 3250) Then
                writeOutToLog("Inventory Sites Feature is not enabled!")
                mMultistepStatus.UpdateStepstatus("Feature is not enabled!", "Complete")
            ElseIf (statusCode <> 0) Then
                ' Builds a readable message from the status fields. Every pair of adjacent
                ' double-quote characters in the status message is shown as <empty>.
                Throw (New Exception("Err in updateListofInventorySites: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                                    "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                                    "StatusSeverity: " & statusSeverity))
            End If
        Else
            Try
                ' Only an inventory site query response is parsed; a response of any other type is
                ' passed over without writing anything.
                If item.Type.GetValue() = QBFC13Lib.ENResponseType.rtInventorySiteQueryRs Then

                    ' DirectCast throws InvalidCastException if Detail is not a site list; the
                    ' Catch below logs that and rethrows it.
                    Dim InventorySiteList As QBFC13Lib.IInventorySiteRetList = DirectCast(item.Detail, QBFC13Lib.IInventorySiteRetList)
                    ParseItemInventorySiteQueryRq(InventorySiteList)
                End If


            Catch ex As Exception
                ' Logs, then rethrows with a bare Throw so the caller sees the original exception
                ' and stack trace.
                writeOutToLog(ex)
                Throw

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Walks the site list in index order, writes each site through UpdateItemInventorySiteRecords
    ''' and advances the progress bar once per entry. It stops early when the data flag is cleared
    ''' or when the user cancels on the status form.
    ''' </summary>
    Private Sub ParseItemInventorySiteQueryRq(objItemInventorySiteList As QBFC13Lib.IInventorySiteRetList)


        'Use pattern from the Hurricane.
        Dim frmBig As New frmStatus

        ' The Finally block closes and disposes frmBig on every exit, including the early returns
        ' inside the loop.
        Try


            ' The bar is reset for this list because the same status form is reused by every step
            ' of the multi-step run.
            mMultistepStatus.MyProgressBar.Minimum = 0

            mMultistepStatus.CurrentRecordNumber.Text = CStr(0)

            ' The maximum is the last zero-based index, not the count. For example, 5 sites give
            ' Maximum 4 and a label of 4, and the record number then runs from 0 to 4.
            mMultistepStatus.MyProgressBar.Maximum = objItemInventorySiteList.Count - 1
            mMultistepStatus.lblMaximumRecord.Text = CStr(objItemInventorySiteList.Count - 1)
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting Inventory Site Data"

            ' Refresh repaints the labels immediately; without it they would not update until the
            ' next message pump.
            mMultistepStatus.Refresh()

            Dim kk As Integer

            ' Each GetAt result is handled on its own, so one bad site stops the loop at that
            ' index and leaves the rows written so far in place.
            For kk = 0 To objItemInventorySiteList.Count - 1

                Dim ItemInventorySiteRet As QBFC13Lib.IInventorySiteRet = objItemInventorySiteList.GetAt(kk)
                ' A Nothing entry is skipped, but the bar still steps and the counter still shows
                ' its index, so the display stays aligned with the list position.
                If ItemInventorySiteRet IsNot Nothing Then
                    UpdateItemInventorySiteRecords(ItemInventorySiteRet)
                    ' Stops early if the data flag has been cleared. Returning still runs the
                    ' Finally block that disposes frmBig.
                    If Not getIsDataOK() Then
                        Return
                    End If
                End If
                mMultistepStatus.MyProgressBar.PerformStep()
                ' Shows the zero-based index, so the last site shows the same number as
                ' lblMaximumRecord.
                mMultistepStatus.CurrentRecordNumber.Text = CStr(kk)

                mMultistepStatus.Refresh()
                ' DoEvents lets the form handle a click on its cancel control during the loop;
                ' without it, the cancel check below could never become true mid-list.
                Application.DoEvents()
                ' Copies the form's cancel state into this object so the caller can see it after
                ' the method returns.
                If mMultistepStatus.getIsCanceled Then
                    setIsCanceled(True)
                    Return
                End If
                ' Drops the reference to the site object before the next GetAt.
                ItemInventorySiteRet = Nothing

            Next kk
        Catch ex As ApplicationException
            setIsDataOK(False)
            writeOutToLog(ex, True)
            Throw

        Catch exGeneric As Exception
            ' Any other failure clears the data flag and is written both to the program's own log
            ' and to the application event log before being rethrown.
            setIsDataOK(False)
            writeOutToLog(exGeneric)
            My.Application.Log.WriteEntry(exGeneric.Message & vbCrLf & exGeneric.StackTrace, TraceEventType.Error)
            Throw
        Finally
            frmBig.Close()
            frmBig.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Replaces one site row for the active file: it deletes any row with the same ListID and
    ''' active-file GUID, then inserts a fresh row. Rows are therefore unique per site and per file
    ''' GUID. If ListID is Nothing, nothing is written.
    ''' </summary>
    Public Sub UpdateItemInventorySiteRecords(objInventorySiteRet As QBFC13Lib.IInventorySiteRet)


        Dim strStoredProcName As String = ""
        Dim strStoredProcValues As String = ""
        Dim strGUID As String = ""

        ' Each call opens and closes its own connection, so a list of N sites costs N open and
        ' close cycles.
        Dim ConnPC As New VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim insCommand As New VistaDBCommand


        If objInventorySiteRet.ListID IsNot Nothing Then

            'DSO only need one open and close statement - at the process level.
            Try
            ConnPC.Open()
            insCommand.Connection = ConnPC
            ' The same GUID is used in both the delete filter and the inserted row, which keeps
            ' rows from different QuickBooks files apart in one table.
            strGUID = getActiveGuid()

            ' The delete is parameterized; its two parameters must be removed before the insert
            ' command text runs.
            insCommand.CommandText = "Delete from tblInventorySite where [InventorySiteListId] = @ListId and ActiveFileGUID = @ActiveFileGUID"
            insCommand.Parameters.AddWithValue("@ListId", objInventorySiteRet.ListID.GetValue.ToString)
            insCommand.Parameters.AddWithValue("@ActiveFileGUID", strGUID)
            insCommand.ExecuteNonQuery()
            ' Clears the delete parameters so the insert below runs with no leftover parameters
            ' attached to the reused command.
            insCommand.Parameters.Clear()
                ' These four columns are always present. EditSequence and IsActive are read
                ' without a Nothing check, so a missing one raises NullReferenceException, which
                ' the outer Catch wraps in an ApplicationException.
                strStoredProcName = "Insert into tblInventorySite ([InventorySiteListId],[ActiveFileGUID],[EditSequence],[IsActive]"
                ' The values text starts with ") values (", so joining it to the column list forms
                ' one statement. IsActive is concatenated as a Boolean and appears unquoted as
                ' True or False. Every later column is paired with one fAppendString call.
                strStoredProcValues = ") values ('" & ic(objInventorySiteRet.ListID.GetValue.ToString) & "','" & strGUID & "','" & ic(objInventorySiteRet.EditSequence.GetValue.ToString) & "'," & objInventorySiteRet.IsActive.GetValue & ""

                ' Each optional field adds its column name and its value in the same If block. The
                ' column order and the value order must match, so moving one append without the
                ' other shifts values into the wrong columns.
                If objInventorySiteRet.Name IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Name]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.Name.GetValue.ToString))
                End If
                If objInventorySiteRet.TimeCreated IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[TimeCreated]"
                    ' TimeCreated is formatted with DateTime.ToString under the current culture,
                    ' so the text stored depends on the machine's regional settings.
                    strStoredProcValues = fAppendString(strStoredProcValues, objInventorySiteRet.TimeCreated.GetValue.ToString)
                End If
                If objInventorySiteRet.TimeModified IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[TimeModified]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objInventorySiteRet.TimeModified.GetValue.ToString)
                End If
                ' ListID and FullName of the parent site are checked separately, so a reference
                ' carrying only one of them still writes that one column.
                If objInventorySiteRet.ParentSiteRef IsNot Nothing Then
                    If objInventorySiteRet.ParentSiteRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[ParentSiteRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.ParentSiteRef.ListID.GetValue.ToString))
                    End If
                    If objInventorySiteRet.ParentSiteRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[ParentSiteRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.ParentSiteRef.FullName.GetValue.ToString))
                    End If
                End If
                ' IsDefaultSite is passed to fAppendString as the text True or False.
                If objInventorySiteRet.IsDefaultSite IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[IsDefaultSite]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objInventorySiteRet.IsDefaultSite.GetValue.ToString)
                End If
                If objInventorySiteRet.SiteDesc IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[SiteDesc]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteDesc.GetValue.ToString))
                End If
                If objInventorySiteRet.Contact IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Contact]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.Contact.GetValue.ToString))
                End If
                If objInventorySiteRet.Phone IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Phone]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.Phone.GetValue.ToString))
                End If
                If objInventorySiteRet.Fax IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Fax]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.Fax.GetValue.ToString))
                End If
                If objInventorySiteRet.Email IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Email]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.Email.GetValue.ToString))
                End If
                ' The structured address fields go to the Site* columns. Each part is optional, so
                ' a site with only a city writes only SiteCity.
                If objInventorySiteRet.SiteAddress IsNot Nothing Then
                    If objInventorySiteRet.SiteAddress.Addr1 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteAddr1]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.Addr1.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.Addr2 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteAddr2]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.Addr2.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.Addr3 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteAddr3]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.Addr3.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.Addr4 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteAddr4]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.Addr4.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.Addr5 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteAddr5]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.Addr5.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.City IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteCity]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.City.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.State IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteState]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.State.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.PostalCode IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SitePostalCode]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.PostalCode.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddress.Country IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteCountry]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddress.Country.GetValue.ToString))
                    End If
                End If

                ' The address block is stored separately in the SiteBlock* columns; only Addr1 to
                ' Addr5 are read from it.
                If objInventorySiteRet.SiteAddressBlock IsNot Nothing Then
                    If objInventorySiteRet.SiteAddressBlock.Addr1 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteBlockAddr1]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddressBlock.Addr1.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddressBlock.Addr2 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteBlockAddr2]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddressBlock.Addr2.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddressBlock.Addr3 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteBlockAddr3]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddressBlock.Addr3.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddressBlock.Addr4 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteBlockAddr4]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddressBlock.Addr4.GetValue.ToString))
                    End If
                    If objInventorySiteRet.SiteAddressBlock.Addr5 IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SiteBlockAddr5]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objInventorySiteRet.SiteAddressBlock.Addr5.GetValue.ToString))
                    End If
                End If


                ' Closes the values list. For a site with only a Name beyond the fixed fields, the
                ' statement ends with the [Name]) values (ListID, GUID, EditSequence, True or
                ' False, then the Name value as fAppendString adds it, and a final ).
                strStoredProcName = strStoredProcName & strStoredProcValues & ")"

                ' Only the insert is inside this inner Try, so VistaDB errors from the delete
                ' above reach the outer Catch and are wrapped there instead.
                Try
                    insCommand.CommandText = strStoredProcName
                    insCommand.ExecuteNonQuery()

                Catch vEx As VistaDB.Diagnostic.VistaDBException
                    ' Error 250 is handled as a duplicate record. It shows a message box, which
                    ' blocks until the user dismisses it, and is then rethrown as an
                    ' ApplicationException so the outer handler passes it through unchanged.
                    If vEx.ErrorId = 250 Then
                        MsgBox("Err in UpdateItemInventorySiteRecords: Duplicate InventorySite records detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Employee mappings and then refresh again")
                        writeOutToLog(vEx, False, "Duplicate UpdateItemInventorySiteRecords detected.")
                        Throw New ApplicationException("Duplicate UpdateItemInventorySiteRecords detected")
                    Else
                        ' For any other VistaDB error, the full statement text is logged so the
                        ' failing values can be seen.
                        writeOutToLog(vEx, False, strStoredProcName)
                        Throw New ApplicationException("Err in UpdateItemInventorySiteRecords: SQL error # " & vEx.ErrorId & " Message " & vEx.LevelMessage, vEx)
                    End If
                End Try
            Catch aex As ApplicationException
                ' ApplicationExceptions from the inner handler are rethrown untouched so they are
                ' not wrapped a second time by the generic Catch below.
                Throw
            Catch ex As Exception
                ' Covers failures in opening the connection, in getActiveGuid, in the delete, or
                ' from a Nothing field, and wraps them with the original message and stack trace.
                writeOutToLog(ex)
                Throw (New ApplicationException("Err in UpdateItemInventorySiteRecords: The update Inventory Site program failed so the InventorySite List may be out of sync!" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, ex))
            Finally
                ' Runs on success and on every throw, so the per-call connection and command never
                ' outlive the call.
                ConnPC.Close()
                insCommand.Dispose()
                ConnPC.Dispose()
            End Try


        End If





    End Sub
    ''' <summary>
    ''' Pages through the inventory assembly list with a QuickBooks iterator, iterationNumber
    ''' records per request. Each page is handed to ParseItemInventoryAssemblyQueryRq together with
    ''' a running offset and an estimated total, so the progress bar spans all pages.
    ''' </summary>
    Public Sub updateListofItemInventoryAssemblies(Optional strModifiedFromdatetime As String = "")
        Try
            Dim qbItemInventoryAssembly As QBFC13Lib.IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
            Dim objAppendItemInventoryAssemblyQueryRq As QBFC13Lib.IItemInventoryAssemblyQuery = qbItemInventoryAssembly.AppendItemInventoryAssemblyQueryRq()

            ' itStart opens a new iterator. MaxReturned caps each page; the same request object is
            ' reused for every later page.
            objAppendItemInventoryAssemblyQueryRq.iterator.SetValue(QBFC13Lib.ENiterator.itStart)
            objAppendItemInventoryAssemblyQueryRq.ORListQueryWithOwnerIDAndClass.ListWithClassFilter.MaxReturned.SetValue(iterationNumber)
            Dim responseMsgSet As QBFC13Lib.IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(qbItemInventoryAssembly)

            ' itemcounter is the absolute index of the first record in the current page.
            ' returnedMaxCount is the estimated total, fixed on the first page.
            Dim itemcounter As Integer = 0
            Dim returnedMaxCount As Integer = 0

            ' Each pass handles one response. The loop ends when nothing remains, on an empty
            ' result, on cancel, or on a thrown error.
            While True
                Dim item As QBFC13Lib.IResponse = Nothing
                If Not QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, item) Then
                    Dim statusCode As Integer = item.StatusCode
                    Dim statusMessage As String = item.StatusMessage
                    Dim statusSeverity As String = item.StatusSeverity
                    ' Status 1 means no assemblies. It is logged, the step is marked complete, and
                    ' the method returns without touching any table.
                    If (statusCode = 1) Then
                        writeOutToLog("ListofItemInventoryAssemblies: No Data Found!")
                        mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")

                        Return
                    ElseIf (statusCode <> 0) Then
                        ' Any other nonzero status stops paging. The outer Catch logs the
                        ' exception again before rethrowing it.
                        Throw (New Exception("Err in updateListofItemInventoryAssemblies: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                                            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                                            "StatusSeverity: " & statusSeverity))
                    End If
                Else
                    Try
                        If item.Type.GetValue() = QBFC13Lib.ENResponseType.rtItemInventoryAssemblyQueryRs Then
                            ' TryCast yields Nothing for a response of another shape; the Count
                            ' call below would then throw, and that exception is logged and
                            ' rethrown.
                            Dim objItemInventoryAssemblyList As QBFC13Lib.IItemInventoryAssemblyRetList = TryCast(item.Detail, QBFC13Lib.IItemInventoryAssemblyRetList)
                            ' The total is estimated once. A first page smaller than the page size
                            ' is the whole list. Otherwise the total is the remaining count plus
                            ' one page. For example, with a page size of 100 and 250 assemblies,
                            ' the first page gives 150 + 100 = 250.
                            If returnedMaxCount = 0 Then
                                If objItemInventoryAssemblyList.Count < iterationNumber Then
                                    returnedMaxCount = objItemInventoryAssemblyList.Count
                                Else
                                    returnedMaxCount = item.iteratorRemainingCount + iterationNumber
                                End If
                            End If
                            ' The offset is passed before it is advanced, so with pages of 100,
                            ' 100 and 50 the offsets are 0, 100 and 200.
                            ParseItemInventoryAssemblyQueryRq(objItemInventoryAssemblyList, itemcounter, returnedMaxCount)
                            itemcounter = itemcounter + objItemInventoryAssemblyList.Count
                            ' A cancel on any page returns at once and requests no further pages.
                            If getIsCanceled() Then
                                Return
                            End If
                        End If


                    Catch ex As Exception
                        writeOutToLog(ex)
                        Throw

                    End Try
                End If
                ' iteratorRemainingCount comes from the response just handled; zero or less means
                ' the last page has been processed.
                If item.iteratorRemainingCount <= 0 Then
                    Exit While
                End If
                ' Continuing needs the iteratorID from the previous response; without itContinue
                ' and this ID the request would start again from the first page.
                objAppendItemInventoryAssemblyQueryRq.iteratorID.SetValue(item.iteratorID)
                objAppendItemInventoryAssemblyQueryRq.iterator.SetValue(QBFC13Lib.ENiterator.itContinue)
                responseMsgSet = mQBFunctions.QBConnection.DoRequests(qbItemInventoryAssembly)
            End While
        Catch ex As Exception
            ' Errors from any page end the whole run. They are logged here and in the event log,
            ' then rethrown to the caller.
            writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Writes one page of assemblies over a single connection opened here and shared by every
    ''' record in the page. The progress display is positioned from the page offset and the
    ''' estimated total, so consecutive pages continue one bar.
    ''' </summary>
    Private Sub ParseItemInventoryAssemblyQueryRq(objItemInventoryAssemblyList As QBFC13Lib.IItemInventoryAssemblyRetList, iteratorCnt As Integer, maxCnt As Integer)


        'Use pattern from the Hurricane.
        Dim frmBig As New frmStatus
        Dim cn As New VistaDBConnection(My.Settings.dsInformationWarehouse)

        ' Turns the count into a last zero-based index. For example, an estimate of 250 gives a
        ' maximum of 249; an estimate of 0 stays 0.
        If maxCnt > 0 Then
            maxCnt -= 1
        End If
        Try
            cn.Open()


            mMultistepStatus.MyProgressBar.Minimum = 0

            ' Starts the counter at the page offset. On the second 100-record page it shows 100,
            ' and it reaches 199 by the end of that page.
            mMultistepStatus.CurrentRecordNumber.Text = CStr(iteratorCnt)

            mMultistepStatus.MyProgressBar.Maximum = maxCnt
            mMultistepStatus.lblMaximumRecord.Text = CStr(maxCnt)

            ' The bar resumes at the offset instead of zero, so each page continues where the
            ' previous one stopped.
            mMultistepStatus.MyProgressBar.Value = iteratorCnt
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting Item Inventory Assembly List..."

            ' The record counter labels are made visible here.
            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.lblOF.Visible = True
            mMultistepStatus.CurrentRecordNumber.Visible = True

            mMultistepStatus.Refresh()

            Dim kk As Integer

            ' Records are written in list order. A failure stops the page at that record, and the
            ' rows already written for earlier records stay.
            For kk = 0 To objItemInventoryAssemblyList.Count - 1

                Dim itmADT As QBFC13Lib.IItemInventoryAssemblyRet = objItemInventoryAssemblyList.GetAt(kk)
                If itmADT IsNot Nothing Then
                    ' The shared open connection is passed in; UpdateItemInventoryAssemblyRecord
                    ' neither opens nor closes it.
                    UpdateItemInventoryAssemblyRecord(itmADT, cn)
                End If
                mMultistepStatus.MyProgressBar.PerformStep()
                ' Shows the absolute record index across pages, not the index within this page.
                mMultistepStatus.CurrentRecordNumber.Text = CStr(kk + iteratorCnt)
                mMultistepStatus.Refresh()
                Application.DoEvents()
                ' Checked after each record; a cancel stops the page, and the Finally block still
                ' closes the connection and the form.
                If mMultistepStatus.getIsCanceled Then
                    setIsCanceled(True)
                    Return
                End If
                itmADT = Nothing

            Next kk
            cn.Close()
        Catch ex As ApplicationException
            ' Unlike the site parser, this handler leaves the data flag unchanged; it only logs
            ' and rethrows.
            writeOutToLog(ex, True)
            Throw

        Catch exGeneric As Exception
            writeOutToLog(exGeneric)
            My.Application.Log.WriteEntry(exGeneric.Message & vbCrLf & exGeneric.StackTrace, TraceEventType.Error)
            Throw
        Finally
            ' Closes the shared connection on every exit path, including a cancel or a thrown
            ' error.
            cn.Close()
            frmBig.Close()
            frmBig.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Replaces one assembly and all its component lines for the active file on the caller's open
    ''' connection. It deletes the header row, inserts a new header, deletes every line row, then
    ''' inserts one row per line that has an item reference.
    ''' </summary>
    Public Sub UpdateItemInventoryAssemblyRecord(objItemInventoryAssemblyRet As QBFC13Lib.IItemInventoryAssemblyRet, cn As VistaDBConnection)

        Dim strStoredProcName As String = ""
        Dim strStoredProcValues As String = ""
        Dim strGUID As String = ""
        ' Loop index over the component lines; it is also stored as LineNbr.
        Dim i As Integer

        Dim insCommand As New VistaDBCommand


        ' An assembly without a ListID is passed over, and none of its rows are touched.
        If objItemInventoryAssemblyRet.ListID IsNot Nothing Then

            'DSO only need one open and close statement - at the process level.

            insCommand.Connection = cn
            ' The GUID scopes every delete and insert below to the active QuickBooks file.
            strGUID = getActiveGuid()

            ' This delete runs before the Try below, so a VistaDB error here leaves the method
            ' unwrapped and is caught by the parser's generic handler.
            insCommand.CommandText = "Delete from tblItemInventoryAssembly where [ItemInventoryAssemblyListId] = @ListId and ActiveFileGUID = @ActiveFileGUID"
            insCommand.Parameters.AddWithValue("@ListId", objItemInventoryAssemblyRet.ListID.GetValue.ToString)
            insCommand.Parameters.AddWithValue("@ActiveFileGUID", strGUID)
            insCommand.ExecuteNonQuery()
            insCommand.Parameters.Clear()
            Try
                ' The header row always has these four columns. EditSequence and IsActive are read
                ' without a Nothing check, as in the site insert.
                strStoredProcName = "Insert into tblItemInventoryAssembly ([ItemInventoryAssemblyListId],[ActiveFileGUID],[EditSequence],[IsActive]"
                strStoredProcValues = ") values ('" & ic(objItemInventoryAssemblyRet.ListID.GetValue.ToString) & "','" & strGUID & "','" & ic(objItemInventoryAssemblyRet.EditSequence.GetValue.ToString) & "'," & objItemInventoryAssemblyRet.IsActive.GetValue & ""

                If objItemInventoryAssemblyRet.Name IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Name]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.Name.GetValue.ToString))
                End If
                If objItemInventoryAssemblyRet.FullName IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[FullName]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.FullName.GetValue.ToString))
                End If
                If objItemInventoryAssemblyRet.TimeCreated IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[TimeCreated]"
                    ' The time is copied into a DateTime and formatted with the current culture.
                    Dim myDate As DateTime = objItemInventoryAssemblyRet.TimeCreated.GetValue
                    strStoredProcValues = fAppendString(strStoredProcValues, myDate.ToString)
                End If
                If objItemInventoryAssemblyRet.TimeModified IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[TimeModified]"
                    Dim myDate As DateTime = objItemInventoryAssemblyRet.TimeModified.GetValue
                    strStoredProcValues = fAppendString(strStoredProcValues, myDate.ToString)
                End If
                If objItemInventoryAssemblyRet.BarCodeValue IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[BarCodeValue]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.BarCodeValue.GetValue.ToString))
                End If
                If objItemInventoryAssemblyRet.ClassRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.ClassRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[ClassRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.ClassRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.ClassRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[ClassRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.ClassRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.ParentRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.ParentRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[ParentRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.ParentRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.ParentRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[ParentRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.ParentRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.Sublevel IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Sublevel]"
                    ' Sublevel is stored as a plain integer, without ic.
                    Dim Sublev As Integer = objItemInventoryAssemblyRet.Sublevel.GetValue
                    strStoredProcValues = fAppendString(strStoredProcValues, Sublev.ToString)
                End If
                If objItemInventoryAssemblyRet.ManufacturerPartNumber IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[ManufacturerPartNumber]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.ManufacturerPartNumber.GetValue.ToString))
                End If
                If objItemInventoryAssemblyRet.UnitOfMeasureSetRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.UnitOfMeasureSetRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[UOMListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.UnitOfMeasureSetRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.UnitOfMeasureSetRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[UOMFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.UnitOfMeasureSetRef.FullName.GetValue.ToString))
                    End If
                End If
                ' CStr turns the Boolean into True or False before it is appended.
                If objItemInventoryAssemblyRet.IsTaxIncluded IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[IsTaxIncluded]"
                    strStoredProcValues = fAppendString(strStoredProcValues, CStr(objItemInventoryAssemblyRet.IsTaxIncluded.GetValue))
                End If
                If objItemInventoryAssemblyRet.SalesTaxCodeRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.SalesTaxCodeRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SalesTaxCodeRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.SalesTaxCodeRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.SalesTaxCodeRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[SalesTaxCodeRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.SalesTaxCodeRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.SalesDesc IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[SalesDesc]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.SalesDesc.GetValue.ToString))
                End If
                If objItemInventoryAssemblyRet.SalesPrice IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[SalesPrice]"
                    ' Prices, costs and quantities are appended through ToString without ic, so
                    ' the decimal separator follows the current culture.
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.SalesPrice.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.IncomeAccountRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.IncomeAccountRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[IncomeAccountRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.IncomeAccountRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.IncomeAccountRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[IncomeAccountRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.IncomeAccountRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.PurchaseDesc IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[PurchaseDesc]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.PurchaseDesc.GetValue.ToString))
                End If
                If objItemInventoryAssemblyRet.PurchaseCost IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[PurchaseCost]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.PurchaseCost.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.PurchaseTaxCodeRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.PurchaseTaxCodeRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[PurchaseTaxCodeRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.PurchaseTaxCodeRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.PurchaseTaxCodeRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[PurchaseTaxCodeRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.PurchaseTaxCodeRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.COGSAccountRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.COGSAccountRef.ListID IsNot Nothing Then
                        ' These column names are spelled COGAccountRef in the table and must stay
                        ' in step with the schema, not with the QuickBooks property name.
                        strStoredProcName = strStoredProcName & ",[COGAccountRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.COGSAccountRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.COGSAccountRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[COGAccountRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.COGSAccountRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.PrefVendorRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.PrefVendorRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[PrefVendorRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.PrefVendorRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.PrefVendorRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[PrefVendorRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.PrefVendorRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.AssetAccountRef IsNot Nothing Then
                    If objItemInventoryAssemblyRet.AssetAccountRef.ListID IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[AssetAccountRefListId]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.AssetAccountRef.ListID.GetValue.ToString))
                    End If
                    If objItemInventoryAssemblyRet.AssetAccountRef.FullName IsNot Nothing Then
                        strStoredProcName = strStoredProcName & ",[AssetAccountRefFullName]"
                        strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.AssetAccountRef.FullName.GetValue.ToString))
                    End If
                End If
                If objItemInventoryAssemblyRet.BuildPoint IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[BuildPoint]"
                    ' BuildPoint, Max and the quantity fields below are numeric and are appended
                    ' through plain ToString.
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.BuildPoint.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.Max IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[Max]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.Max.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.QuantityOnHand IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[QuantityOnHand]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.QuantityOnHand.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.AverageCost IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[AverageCost]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.AverageCost.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.QuantityOnOrder IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[QuantityOnOrder]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.QuantityOnOrder.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.QuantityOnSalesOrder IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[QuantityOnSalesOrder]"
                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyRet.QuantityOnSalesOrder.GetValue.ToString)
                End If
                If objItemInventoryAssemblyRet.ExternalGUID IsNot Nothing Then
                    strStoredProcName = strStoredProcName & ",[ExternalGUID]"
                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyRet.ExternalGUID.GetValue.ToString))
                End If


                ' Closes the header statement in the same way as the site insert.
                strStoredProcName = strStoredProcName & strStoredProcValues & ")"

                Try
                    insCommand.CommandText = strStoredProcName
                    insCommand.ExecuteNonQuery()
                    ' The statement strings are cleared after the header insert. If the line
                    ' delete then fails, the VistaDB handler logs an empty statement; if a line
                    ' insert fails, it logs that line's text.
                    strStoredProcName = ""
                    strStoredProcName = ""
                    strStoredProcValues = ""
                        ' All existing lines for this assembly are removed before any are added,
                        ' so lines dropped in QuickBooks also disappear here. This happens even
                        ' when the new line list is Nothing.
                        insCommand.CommandText = "Delete from tblItemInventoryAssemblyLine where [ItemInventoryAssemblyListId] = @ListId and ActiveFileGUID = @ActiveFileGUID"
                        insCommand.Parameters.AddWithValue("@ListId", objItemInventoryAssemblyRet.ListID.GetValue.ToString)
                        insCommand.Parameters.AddWithValue("@ActiveFileGUID", strGUID)
                        insCommand.ExecuteNonQuery()
                        insCommand.Parameters.Clear()
                    ' With no line list, the assembly is left with no line rows at all.
                    If objItemInventoryAssemblyRet.ItemInventoryAssemblyLineList IsNot Nothing Then
                        For i = 0 To objItemInventoryAssemblyRet.ItemInventoryAssemblyLineList.Count - 1
                            ' LineNbr is the zero-based position of the line in the QuickBooks
                            ' list.
                            strStoredProcName = "Insert into tblItemInventoryAssemblyLine ([ItemInventoryAssemblyListId],[ActiveFileGUID],[LineNbr]"
                            strStoredProcValues = ") values ('" & ic(objItemInventoryAssemblyRet.ListID.GetValue.ToString) & "','" & strGUID & "'," & CStr(i) & ""
                            ' The line is read fresh on each pass; its columns are appended in the
                            ' same paired way as the header fields.
                            Dim objItemInventoryAssemblyLineRet As QBFC13Lib.IItemInventoryAssemblyLine = objItemInventoryAssemblyRet.ItemInventoryAssemblyLineList.GetAt(i)

                            If objItemInventoryAssemblyLineRet.ItemInventoryRef IsNot Nothing Then
                                If objItemInventoryAssemblyLineRet.ItemInventoryRef.ListID IsNot Nothing Then
                                    strStoredProcName = strStoredProcName & ",[ItemInventoryAssemblyLineListId]"
                                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyLineRet.ItemInventoryRef.ListID.GetValue.ToString))
                                End If

                                If objItemInventoryAssemblyLineRet.ItemInventoryRef.FullName IsNot Nothing Then
                                    strStoredProcName = strStoredProcName & ",[Fullname]"
                                    strStoredProcValues = fAppendString(strStoredProcValues, ic(objItemInventoryAssemblyLineRet.ItemInventoryRef.FullName.GetValue.ToString))
                                End If
                                If objItemInventoryAssemblyLineRet.Quantity IsNot Nothing Then
                                    strStoredProcName = strStoredProcName & ",[Quantity]"
                                    strStoredProcValues = fAppendString(strStoredProcValues, objItemInventoryAssemblyLineRet.Quantity.GetValue.ToString)
                                End If

                                ' Each line is inserted as soon as it is built. A failure part-way
                                ' leaves the earlier lines written and the later ones missing.
                                strStoredProcName = strStoredProcName & strStoredProcValues & ")"

                                insCommand.CommandText = strStoredProcName
                                insCommand.ExecuteNonQuery()
                            End If
                            ' The strings are reset so the next line starts from its own fixed
                            ' columns.
                            strStoredProcName = ""
                            strStoredProcName = ""
                            strStoredProcValues = ""

                        Next i

                    End If
                Catch vEx As VistaDB.Diagnostic.VistaDBException
                    ' The duplicate case is handled as in the site insert: a blocking message box,
                    ' then an ApplicationException that the outer handler passes through
                    ' unchanged.
                    If vEx.ErrorId = 250 Then
                        MsgBox("Err in UpdateItemInventoryAssemblyRecord: Duplicate records detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Assembly mappings and then refresh again")
                        writeOutToLog(vEx, False, "Duplicate Records detected.")
                        Throw New ApplicationException("Duplicate Records detected")
                    Else
                        ' Other VistaDB errors log whatever statement text is current and are
                        ' wrapped with the error id and level message.
                        writeOutToLog(vEx, False, strStoredProcName)
                        Throw New ApplicationException("Err in UpdateItemInventorySiteRecords: SQL error # " & vEx.ErrorId & " Message " & vEx.LevelMessage, vEx)
                    End If
                End Try
            Catch aex As ApplicationException
                ' Passes already-built ApplicationExceptions through without adding another layer.
                Throw
            Catch ex As Exception
                ' Wraps any other failure from the header or line inserts, such as a missing
                ' EditSequence, in an ApplicationException that keeps the original as its inner
                ' exception.
                writeOutToLog(ex)
                Throw (New ApplicationException("Err in UpdateItemInventorySiteRecords: The update Inventory Site program failed so the InventorySite List may be out of sync!" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, ex))

            End Try


        End If
    End Sub

End Class
