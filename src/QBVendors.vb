Imports ObraLio.modStandardFunctions
Imports ObraLio.QBFunctions
Imports VistaDB.Provider
Imports VistaDB.Diagnostic

''' <summary>
''' Reads the vendor list out of QuickBooks through QBFC13Lib, one page at a time. It stores each
''' vendor, with its contacts and custom fields, in the VistaDB tables tblVendors and
''' tblVendorContacts, keyed by vendor ListID and the active file GUID. Two single-vendor lookups at
''' the end query QuickBooks directly and write nothing.
''' </summary>
Public Class QBVendors
    Implements IDisposable

    ' To detect redundant calls
    Private disposedValue As Boolean

    Private mQBSession As QBFC13Lib.QBSessionManager
    ''' <summary>
    ''' Source of the QuickBooks connection, the request objects and the country setting used by
    ''' every query here.
    ''' </summary>
    Private mQBFunctions As QBFunctions
    ''' <summary>
    ''' Built in the constructor from the same QBFunctions and status form. UpdateVendorRecord hands
    ''' it each vendor's data extension entries.
    ''' </summary>
    Private mQBCustom As QBCustomFields

    Private WithEvents dsReadOnlyData As DataSet
    ''' <summary>
    ''' Shared cancel flag. ParseVendorsQueryRq sets it when the status form reports a cancel, and
    ''' UpdateListofVendors checks it before asking QuickBooks for the next page. Nothing here sets
    ''' it back to False. Once it is set, a later UpdateListofVendors call fetches only its first
    ''' page unless a caller first clears it with setIsCanceled(False).
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Status window that receives progress text and bar updates. Its own cancel flag is polled
    ''' after every vendor.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus
    ''' <summary>
    ''' Page size for the iterated vendor query, read from My.Settings.IterationCount when the
    ''' object is created. The first page also uses it to estimate the total record count.
    ''' </summary>
    Public iterationNumber As Integer = My.Settings.IterationCount

    ''' <summary>
    ''' Holds no cleanup code for either the disposing or the finalizing path. Its only effect is to
    ''' mark the instance as disposed, so later calls do nothing further.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do Not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this instance.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Lets a caller set or clear the shared cancel flag, for example to clear it before starting a
    ''' new run.
    ''' </summary>
    Public Sub setIsCanceled(c As Boolean)
        Me.IsCanceled = c
    End Sub

    Public Function getIsCanceled() As Boolean
        Return Me.IsCanceled
    End Function

    ''' <summary>
    ''' Wires the instance to an existing QuickBooks connection and status form. Both must be ready
    ''' before any query method is called, because nothing here opens a session.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mQBCustom = New QBCustomFields(mQBFunctions, lMultistepStatus)
        mMultistepStatus = lMultistepStatus
    End Sub


    ''' <summary>
    ''' Walks the whole vendor list with a QuickBooks iterator and writes every page to the database
    ''' through ParseVendorsQueryRq. The first request starts the iterator; each later request
    ''' re-sends the same request object with the iterator id returned last time. With a non-empty
    ''' argument, only vendors modified from that moment on are fetched. The string must parse with
    ''' Date.Parse, or the FormatException is logged and rethrown by the outer handler.
    ''' </summary>
    Public Sub UpdateListofVendors(Optional ByVal strModifiedFromdatetime As String = "")
        Dim q As QBFC13Lib.IMsgSetRequest
        Dim v As QBFC13Lib.IVendorQuery
        Dim r As QBFC13Lib.IMsgSetResponse
        Dim ResponseDetail As QBFC13Lib.IVendorRetList
        ' Number of vendors handled before the current page. It is the starting record number
        ' shown on the progress bar.
        Dim iteratorCounter As Integer = 0
        ' Estimated total vendor count. It is fixed from the first successful page and kept for
        ' the rest of the run.
        Dim maxCounter As Integer = 0

        Try

            'Get your request in and open your connection with quickbooks

            q = mQBFunctions.SetRequestObject(True, 13, 0)
            ' Keeping the query object v lets the iterator fields below be changed in place before
            ' q is re-sent for the next page.
            v = q.AppendVendorQueryRq
            v.OwnerIDList.Add("0")

            If strModifiedFromdatetime <> "" Then

                ' This branch passes False as the second argument and the fallback passes True, so
                ' the two branches differ in that flag as well as in the date.
                v.ORVendorListQuery.VendorListFilter.FromModifiedDate.SetValue(Date.Parse(strModifiedFromdatetime), False)
            Else
                ' With no start date, the filter is still set, to the start of 1971, so every
                ' vendor modified after that is included.
                v.ORVendorListQuery.VendorListFilter.FromModifiedDate.SetValue(Date.Parse("1/1/1971"), True)
            End If
            v.iterator.SetValue(QBFC13Lib.ENiterator.itStart)
            ' MaxReturned caps each page at iterationNumber vendors. The remaining vendors are
            ' fetched with itContinue further down.
            v.ORVendorListQuery.VendorListFilter.MaxReturned.SetValue(iterationNumber)
            r = mQBFunctions.QBConnection.DoRequests(q)


            ' Runs once per page. The loop ends on status 1, when no items remain, after a cancel,
            ' or through an exception.
            While 1 = 1
                Dim Response As QBFC13Lib.IResponse = Nothing

                ' CheckQBResponseForErrors is expected to fill Response, since both branches read
                ' it afterward. A False result sends control to the status-code handling.
                If CheckQBResponseForErrors(r, mQBFunctions.MyQuickBooksCountry, Response) = False Then
                    Dim statusCode As Integer = Response.StatusCode
                    Dim statusMessage As String = Response.StatusMessage
                    Dim statusSeverity As String = Response.StatusSeverity

                    ' Status 1 ends the run with "NO DATA!" on the status form. Status 0 falls
                    ' through to the paging check. Any other code is raised as an exception
                    ' carrying the code, message and severity.
                    Select Case statusCode
                        Case 1

                            'ok error
                            mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                            Exit While

                        Case 0

                            'ok none found

                        Case Else
                            ' The Replace swaps a pair of double quotes in the message for
                            ' "<empty>" before the text is shown.
                            Throw New Exception("Err in UpdateListofVendors: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & statusCode & vbCrLf & vbCrLf & "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & statusSeverity)


                    End Select
                Else
                    Try
                        ' Only the first response in the set is checked for status 0. A page with
                        ' any other status is not parsed, but the paging check below still runs.
                        If r.ResponseList.GetAt(0).StatusCode = 0 Then
                            ResponseDetail = TryCast(Response.Detail, QBFC13Lib.IVendorRetList)
                            'because we do not know the maximum number of items we need to iterate through, we must iterate through them all
                            If maxCounter = 0 Then
                                If ResponseDetail.Count < iterationNumber Then
                                    maxCounter = ResponseDetail.Count
                                Else
                                    maxCounter = Response.iteratorRemainingCount + iterationNumber
                                End If
                            End If

                            ' The page's vendors are written before the next page is requested, so
                            ' pages already handled stay stored if a later page fails.
                            ParseVendorsQueryRq(r, iteratorCounter, maxCounter, True)
                            ' Advances the base record number by this page's size. With pages of
                            ' 100 it goes 0, 100, 200, 300.
                            iteratorCounter += (ResponseDetail.Count)
                        End If

                    Catch ex As Exception
                        writeOutToLog(ex)
                        Throw

                    End Try
                End If

                ' Another page is requested only while QuickBooks reports remaining items and no
                ' cancel has been recorded. The same request object q is re-sent with itContinue
                ' and this response's iterator id, so its date filter and page size carry over.
                If Response.iteratorRemainingCount > 0 AndAlso Not IsCanceled Then
                    v.iteratorID.SetValue(Response.iteratorID)
                    v.iterator.SetValue(QBFC13Lib.ENiterator.itContinue)

                    r = mQBFunctions.QBConnection.DoRequests(q)

                Else
                    'End of the data
                    Exit While
                End If
            End While

        Catch ex As Exception
            writeOutToLog(ex)
            ' Besides writeOutToLog, the message and stack trace go to the application log as a
            ' warning before the exception is rethrown to the caller.
            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, System.Diagnostics.TraceEventType.Warning)
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Writes one page of vendors to the database and drives the progress bar. It opens one VistaDB
    ''' connection from My.Settings.dsInformationWarehouse for the page and passes it to
    ''' UpdateVendorRecord for each vendor in it.
    ''' </summary>
    Private Sub ParseVendorsQueryRq(ByVal responseMsgSet As QBFC13Lib.IMsgSetResponse, ByVal iteratorCnt As Integer, ByVal maxCnt As Integer, ByVal IsAcctActive As Boolean)
        Dim R As QBFC13Lib.IResponseList
        Dim oResponse As QBFC13Lib.IResponse
        Dim L As Integer
        Dim ResponseDetail As QBFC13Lib.IVendorRetList
        Dim p As VistaDBConnection
        Dim I As Integer
        With responseMsgSet
            R = .ResponseList
            L = R.Count
            'loop through result so far
            If maxCnt > 0 Then
                ' The bar's maximum is one less than the estimated total because the record
                ' numbers shown start at 0. With maxCnt 350 the maximum becomes 349, and the last
                ' vendor of a 350-vendor run (page base 300, index 49) shows 349. maxCnt is ByVal,
                ' so each page starts again from the caller's value.
                maxCnt = maxCnt - 1
            End If
            ' The connection lives for the whole page. The Finally below closes it on every path
            ' through the Try, including a cancel.
            p = New VistaDBConnection(My.Settings.dsInformationWarehouse)
            p.Open()
            For I = 0 To R.Count - 1
                oResponse = R.GetAt(I)

                If oResponse.Detail IsNot Nothing Then
                    oResponse.Type.GetValue()

                    ' Only responses whose type value is 1110 are processed; others are passed
                    ' over without any action.
                    Select Case oResponse.Type.GetValue()
                        Case 1110
                            ResponseDetail = oResponse.Detail
                            Dim i2 As Integer = 0
                            ' A frmStatus instance is created for each page and is closed and
                            ' disposed in the Finally.
                            Dim st As New frmStatus
                            Try
                                ' The bar is reset for each page to start at that page's base
                                ' record number, so it continues where the previous page ended
                                ' rather than restarting at zero.
                                mMultistepStatus.MyProgressBar.Minimum = 0

                                mMultistepStatus.CurrentRecordNumber.Text = iteratorCnt
                                mMultistepStatus.MyProgressBar.Maximum = maxCnt

                                mMultistepStatus.lblMaximumRecord.Text = maxCnt
                                mMultistepStatus.MyProgressBar.Value = iteratorCnt
                                mMultistepStatus.MyProgressBar.Step = 1
                                mMultistepStatus.lblDataType.Text = "Extracting Vendor List..."

                                mMultistepStatus.Refresh()

                                ' Each vendor is written with its own delete and insert through
                                ' UpdateVendorRecord. A Nothing entry is skipped but still
                                ' advances the bar.
                                For i2 = 0 To ResponseDetail.Count - 1
                                    Dim retIList As QBFC13Lib.IVendorRet = ResponseDetail.GetAt(i2)
                                    If retIList IsNot Nothing Then
                                        UpdateVendorRecord(retIList, p)
                                    End If

                                    mMultistepStatus.MyProgressBar.PerformStep()
                                    mMultistepStatus.CurrentRecordNumber.Text = i2 + iteratorCnt
                                    mMultistepStatus.Refresh()
                                    ' DoEvents lets the status form repaint and handle a cancel
                                    ' click between vendors. Without it, the cancel flag checked
                                    ' next could not change while a page is running.
                                    Application.DoEvents()
                                    If mMultistepStatus.getIsCanceled Then
                                        setIsCanceled(True)
                                        ' Exit Sub inside the Try still runs the Finally, so the
                                        ' connection and frmStatus are closed. The caller then
                                        ' sees IsCanceled and requests no more pages.
                                        Exit Sub
                                    End If

                                    retIList = Nothing
                                Next i2
                                p.Close()
                            Catch ex As ApplicationException
                                ' UpdateVendorRecord raises ApplicationException for its database
                                ' failures, including a duplicate vendor. It is logged with the
                                ' extra True argument and rethrown unchanged.
                                writeOutToLog(ex, True)

                                Throw
                            Catch ex2 As Exception
                                writeOutToLog(ex2)
                                My.Application.Log.WriteEntry(ex2.Message & vbCrLf & ex2.StackTrace, System.Diagnostics.TraceEventType.Warning)

                                Throw
                            Finally
                                p.Close()
                                st.Close()
                                st.Dispose()
                            End Try
                    End Select
                Else
                    ' A response with no detail stops the page with an ApplicationException.
                    Throw New ApplicationException("No data available in the Vendor Table")

                End If

            Next I
        End With
    End Sub

    ''' <summary>
    ''' Replaces one vendor's data for the active file. It deletes any row with the same ListID and
    ''' ActiveFileGUID, inserts a fresh row built from the fields QuickBooks returned, then replaces
    ''' the vendor's contact rows the same way. The connection must already be open and belongs to
    ''' the caller; only the command is disposed here.
    ''' </summary>
    Public Sub UpdateVendorRecord(ByVal objVendorRet As QBFC13Lib.IVendorRet, ByVal cn As VistaDBConnection)

        Dim sqlst As String = ""
        Dim sqlval As String = ""
        Dim Bypass As String = ""
        Dim BeginStamp As String

        Dim objcmnd As VistaDBCommand
        Dim strActiveGuid As String = ""
        Dim strSQL As String
        objcmnd = New VistaDBCommand
        BeginStamp = Now.ToString

        Try
            objcmnd.Connection = cn

            ' The active file GUID scopes every delete and insert, so vendor rows stored under
            ' other GUIDs are left untouched.
            strActiveGuid = getActiveGuid()


            ' Deleting first makes a re-run replace the vendor's row instead of adding a second
            ' one. A vendor that is not stored yet simply deletes nothing.
            strSQL = "Delete from tblVendors where [VendorListId] = @VendorListId and ActiveFileGUID = @ActiveFileGUID"

            objcmnd.CommandText = strSQL
            objcmnd.Parameters.AddWithValue("@VendorListId", objVendorRet.ListID.GetValue.ToString)
            objcmnd.Parameters.AddWithValue("@ActiveFileGUID", strActiveGuid)
            objcmnd.ExecuteNonQuery()
            ' The same command is reused for the insert and later for the contacts delete, which
            ' adds parameters with the same names. Clearing here keeps that second delete from
            ' carrying duplicates.
            objcmnd.Parameters.Clear()

            ' The column list in sqlst and the value list in sqlval grow side by side, so columns
            ' and values must be appended in the same order. The first five columns are always
            ' present. Their text values pass through ic and are wrapped in single quotes, while
            ' IsActive is concatenated unquoted as the Boolean's text.
            sqlst = "Insert into tblVendors ([VendorListId],[ActiveFileGUID],[EditSequence],[VendorName],[IsActive]"
            sqlval = ") values ('" & modStandardFunctions.ic(objVendorRet.ListID.GetValue.ToString) & "','" & modStandardFunctions.ic(strActiveGuid) & "','" & modStandardFunctions.ic(objVendorRet.EditSequence.GetValue.ToString) & "','" & modStandardFunctions.ic(objVendorRet.Name.GetValue.ToString) & "'," & objVendorRet.IsActive.GetValue

            ' From here on, a column is added only when QBFC returns the property as non-Nothing.
            ' The column list therefore differs from vendor to vendor, and absent fields are not
            ' named in the insert at all.
            If objVendorRet.TimeCreated IsNot Nothing Then
                sqlst = sqlst & ",[TimeCreated]"
                sqlval = fAppendString(sqlval, objVendorRet.TimeCreated.GetValue.ToString)
            End If
            If objVendorRet.TimeModified IsNot Nothing Then
                sqlst = sqlst & ",[TimeModified]"
                sqlval = fAppendString(sqlval, objVendorRet.TimeModified.GetValue.ToString)
            End If

            If objVendorRet.ClassRef IsNot Nothing Then
                sqlst = sqlst & ",[ClassListId],[ClassName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ClassRef.ListID.GetValue.ToString))
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ClassRef.FullName.GetValue.ToString))
            End If


            If objVendorRet.CompanyName IsNot Nothing Then
                sqlst = sqlst & ",[CompanyName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.CompanyName.GetValue.ToString))
            End If

            If objVendorRet.Salutation IsNot Nothing Then
                sqlst = sqlst & ",[Salutation]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.Salutation.GetValue.ToString))
            End If

            If objVendorRet.FirstName IsNot Nothing Then
                sqlst = sqlst & ",[FirstName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.FirstName.GetValue.ToString))
            End If

            If objVendorRet.MiddleName IsNot Nothing Then
                sqlst = sqlst & ",[MiddleName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.MiddleName.GetValue.ToString))
            End If

            If objVendorRet.LastName IsNot Nothing Then
                sqlst = sqlst & ",[LastName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.LastName.GetValue.ToString))
            End If

            If objVendorRet.JobTitle IsNot Nothing Then
                sqlst = sqlst & ",[JobTitle]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.JobTitle.GetValue.ToString))
            End If

            ' A missing vendor address only adds a note to Bypass. In that case none of the
            ' VendorAddr, city, state, postal or country columns are inserted.
            If objVendorRet.VendorAddress Is Nothing Then
                Bypass = Bypass & "~~~ missing Ship to address"
            Else
                If objVendorRet.VendorAddress.Addr1 IsNot Nothing Then
                    sqlst = sqlst & ",[VendorAddr1]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.Addr1.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.Addr2 IsNot Nothing Then
                    sqlst = sqlst & ",[VendorAddr2]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.Addr2.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.Addr3 IsNot Nothing Then
                    sqlst = sqlst & ",[VendorAddr3]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.Addr3.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.Addr4 IsNot Nothing Then
                    sqlst = sqlst & ",[VendorAddr4]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.Addr4.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.Addr5 IsNot Nothing Then
                    sqlst = sqlst & ",[VendorAddr5]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.Addr5.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.City IsNot Nothing Then
                    sqlst = sqlst & ",[VendorCity]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.City.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.State IsNot Nothing Then
                    sqlst = sqlst & ",[VendorState]"
                    fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.State.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.PostalCode IsNot Nothing Then
                    sqlst = sqlst & ",[VendorPostalCode]"
                    fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.PostalCode.GetValue.ToString))
                End If

                If objVendorRet.VendorAddress.Country IsNot Nothing Then
                    sqlst = sqlst & ",[VendorCountry]"
                    fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorAddress.Country.GetValue.ToString))
                End If

            End If '...not nothing

            ' The ship address follows the same pattern and adds an extra ShipNote column.
            If objVendorRet.ShipAddress Is Nothing Then
                Bypass = Bypass & "~~~ missing Ship to address"

            Else
                If objVendorRet.ShipAddress.Addr1 IsNot Nothing Then
                    sqlst = sqlst & ",[ShipAddr1]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.Addr1.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.Addr2 IsNot Nothing Then
                    sqlst = sqlst & ",[ShipAddr2]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.Addr2.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.Addr3 IsNot Nothing Then
                    sqlst = sqlst & ",[ShipAddr3]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.Addr3.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.Addr4 IsNot Nothing Then
                    sqlst = sqlst & ",[ShipAddr4]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.Addr4.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.Addr5 IsNot Nothing Then
                    sqlst = sqlst & ",[ShipAddr5]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.Addr5.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.City IsNot Nothing Then
                    sqlst = sqlst & ",[ShipCity]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.City.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.State IsNot Nothing Then
                    sqlst = sqlst & ",[ShipState]"
                    fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.State.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.PostalCode IsNot Nothing Then
                    sqlst = sqlst & ",[ShipPostalCode]"
                    fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.PostalCode.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.Country IsNot Nothing Then
                    sqlst = sqlst & ",[ShipCountry]"
                    fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.Country.GetValue.ToString))
                End If

                If objVendorRet.ShipAddress.Note IsNot Nothing Then
                    sqlst = sqlst & ",[ShipNote]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ShipAddress.Note.GetValue.ToString))
                End If
            End If

            ' Phone values keep at most their first 21 characters after ic. A 25-character value
            ' is cut to characters 1 to 21; a shorter one is kept whole.
            If objVendorRet.Phone IsNot Nothing Then
                sqlst = sqlst & ",[Phone]"
                sqlval = fAppendString(sqlval, Mid(modStandardFunctions.ic(objVendorRet.Phone.GetValue.ToString), 1, 21))
            End If
            If objVendorRet.AltPhone IsNot Nothing Then
                sqlst = sqlst & ",[AltPhone]"
                sqlval = fAppendString(sqlval, Mid(modStandardFunctions.ic(objVendorRet.AltPhone.GetValue.ToString), 1, 21))
            End If
            If objVendorRet.Fax IsNot Nothing Then
                sqlst = sqlst & ",[Fax]"
                sqlval = fAppendString(sqlval, Mid(modStandardFunctions.ic(objVendorRet.Fax.GetValue.ToString), 1, 21))
            End If

            If objVendorRet.Cc IsNot Nothing Then
                sqlst = sqlst & ",[CC]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.Cc.GetValue.ToString))
            End If

            If objVendorRet.Contact IsNot Nothing Then
                sqlst = sqlst & ",[Contact]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.Contact.GetValue.ToString))
            End If

            If objVendorRet.AltContact IsNot Nothing Then
                sqlst = sqlst & ",[AltContact]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.AltContact.GetValue.ToString))
            End If

            ' Reference fields write two columns, the referenced ListID and its full name, so both
            ' appear together or not at all.
            If objVendorRet.VendorTypeRef IsNot Nothing Then
                sqlst = sqlst & ",[VendorTypeListId]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorTypeRef.ListID.GetValue.ToString))

                sqlst = sqlst & ",[VendorListName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorTypeRef.FullName.GetValue.ToString))
            End If


            If objVendorRet.TermsRef IsNot Nothing Then
                sqlst = sqlst & ",[TermsListId]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.TermsRef.ListID.GetValue.ToString))

                sqlst = sqlst & ",[TermsName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.TermsRef.FullName.GetValue.ToString))
            End If

            If objVendorRet.CreditLimit IsNot Nothing Then
                sqlst = sqlst & ",[CreditLimit]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.CreditLimit.GetValue.ToString))
            End If

            If objVendorRet.VendorTaxIdent IsNot Nothing Then
                sqlst = sqlst & ",[VendorTaxIdent]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.VendorTaxIdent.GetValue.ToString))
            End If

            ' Boolean values such as this one go to fAppendString without passing through ic.
            If objVendorRet.IsVendorEligibleFor1099 IsNot Nothing Then
                sqlst = sqlst & ",[IsVendorEligibleFor1099]"
                sqlval = fAppendString(sqlval, objVendorRet.IsVendorEligibleFor1099.GetValue)
            End If

            If objVendorRet.BillingRateRef IsNot Nothing Then
                sqlst = sqlst & ",[BillingRateListId]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.BillingRateRef.ListID.GetValue.ToString))

                sqlst = sqlst & ",[BillingRateName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.BillingRateRef.FullName.GetValue.ToString))
            End If


            If objVendorRet.CurrencyRef IsNot Nothing Then
                sqlst = sqlst & ",[CurrencyListId]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.CurrencyRef.ListID.GetValue.ToString))

                sqlst = sqlst & ",[CurrencyName]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.CurrencyRef.FullName.GetValue.ToString))
            End If

            If objVendorRet.AccountNumber IsNot Nothing Then
                sqlst = sqlst & ",[AccountNumber]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.AccountNumber.GetValue.ToString))
            End If

            ' Custom fields are not stored in tblVendors. Each data extension entry with an
            ' OwnerID is passed, together with the vendor ListID and the label "Vendor", to the
            ' custom field handler before the insert runs.
            If objVendorRet.DataExtRetList IsNot Nothing Then
                Dim i As Integer
                For i = 0 To objVendorRet.DataExtRetList.Count - 1
                    Dim dataext As QBFC13Lib.IDataExtRet = objVendorRet.DataExtRetList.GetAt(i)
                    If dataext.OwnerID IsNot Nothing Then
                        mQBCustom.ParseCustomField(dataext, objVendorRet.ListID.GetValue.ToString, "Vendor")
                    End If
                Next i
            End If

            If objVendorRet.Balance IsNot Nothing Then
                sqlst = sqlst & ",[Balance]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.Balance.GetValue.ToString))
            End If

            ' Unlike the earlier references, the sales tax and tax account references check ListID
            ' and FullName separately, so either column can be present without the other.
            If objVendorRet.SalesTaxCodeRef IsNot Nothing Then
                If objVendorRet.SalesTaxCodeRef.ListID IsNot Nothing Then
                    sqlst = sqlst & ",[SalesTaxCodeRefListId]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.SalesTaxCodeRef.ListID.GetValue.ToString))
                End If

                If objVendorRet.SalesTaxCodeRef.FullName IsNot Nothing Then
                    sqlst = sqlst & ",[SalesTaxCodeRefFullName]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.SalesTaxCodeRef.FullName.GetValue.ToString))
                End If
            End If

            If objVendorRet.SalesTaxCountry IsNot Nothing Then
                sqlst = sqlst & ",[SalesTaxCountry]"
                ' The sales tax country is written as CStr of the enum value.
                sqlval = fAppendString(sqlval, CStr(objVendorRet.SalesTaxCountry.GetValue))
            End If

            If objVendorRet.IsSalesTaxAgency IsNot Nothing Then
                sqlst = sqlst & ",[IsSalesTaxAgency]"
                sqlval = fAppendString(sqlval, objVendorRet.IsSalesTaxAgency.GetValue)
            End If

            If objVendorRet.SalesTaxReturnRef IsNot Nothing Then
                If objVendorRet.SalesTaxReturnRef.ListID IsNot Nothing Then
                    sqlst = sqlst & ",[SalesTaxReturnRefListId]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.SalesTaxReturnRef.ListID.GetValue))
                End If

                If objVendorRet.SalesTaxReturnRef.FullName IsNot Nothing Then
                    sqlst = sqlst & ",[SalesTaxReturnRefFullName]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.SalesTaxReturnRef.FullName.GetValue))
                End If
            End If


            If objVendorRet.TaxRegistrationNumber IsNot Nothing Then
                sqlst = sqlst & ",[TaxRegistrationNumber]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.TaxRegistrationNumber.GetValue))
            End If

            If objVendorRet.ReportingPeriod IsNot Nothing Then
                sqlst = sqlst & ",[ReportingPeriod]"
                sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.ReportingPeriod.GetValue))
            End If

            If objVendorRet.IsTaxTrackedOnPurchases IsNot Nothing Then
                sqlst = sqlst & ",[IsTaxTrackedOnPurchases]"
                sqlval = fAppendString(sqlval, objVendorRet.IsTaxTrackedOnPurchases.GetValue)
            End If

            If objVendorRet.TaxOnPurchasesAccountRef IsNot Nothing Then
                If objVendorRet.TaxOnPurchasesAccountRef.ListID IsNot Nothing Then
                    sqlst = sqlst & ",[TaxOnPurchasesAccountRefListId]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.TaxOnPurchasesAccountRef.ListID.GetValue))
                End If

                If objVendorRet.TaxOnPurchasesAccountRef.FullName IsNot Nothing Then
                    sqlst = sqlst & ",[TaxOnPurchasesAccountRefFullName]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.TaxOnPurchasesAccountRef.FullName.GetValue))
                End If
            End If

            If objVendorRet.IsTaxTrackedOnSales IsNot Nothing Then
                sqlst = sqlst & ",[IsTaxTrackedOnSales]"
                sqlval = fAppendString(sqlval, objVendorRet.IsTaxTrackedOnSales.GetValue)
            End If

            If objVendorRet.TaxOnSalesAccountRef IsNot Nothing Then
                If objVendorRet.TaxOnSalesAccountRef.ListID IsNot Nothing Then
                    sqlst = sqlst & ",[TaxOnSalesAccountRefListId]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.TaxOnSalesAccountRef.ListID.GetValue))
                End If

                If objVendorRet.TaxOnSalesAccountRef.FullName IsNot Nothing Then
                    sqlst = sqlst & ",[TaxOnSalesAccountRefFullName]"
                    sqlval = fAppendString(sqlval, modStandardFunctions.ic(objVendorRet.TaxOnSalesAccountRef.FullName.GetValue))
                End If
            End If

            If objVendorRet.IsTaxOnTax IsNot Nothing Then
                sqlst = sqlst & ",[IsTaxOnTax]"
                sqlval = fAppendString(sqlval, objVendorRet.IsTaxOnTax.GetValue)
            End If


            ' The closing parenthesis completes the statement, giving the shape "Insert into
            ' tblVendors ([VendorListId],...,[IsActive],...) values
            ' ('...','...','...','...',True,...)".
            sqlst = sqlst & sqlval & ")"
            Try

                objcmnd.CommandText = sqlst
                objcmnd.ExecuteNonQuery()
                ' The strings are cleared after each successful statement, so the SQL text logged
                ' on an error is the statement that was being built or run when it failed.
                sqlst = ""
                sqlst = ""
                sqlval = ""

                ' Contacts are deleted for this vendor and file even when QuickBooks returns no
                ' contact list, so contacts removed in QuickBooks also disappear here on refresh.
                strSQL = "Delete from tblVendorContacts where [VendorListId] = @VendorListId and ActiveFileGUID = @ActiveFileGUID"

                objcmnd.CommandText = strSQL
                objcmnd.Parameters.AddWithValue("@VendorListId", objVendorRet.ListID.GetValue.ToString)
                objcmnd.Parameters.AddWithValue("@ActiveFileGUID", strActiveGuid)
                objcmnd.ExecuteNonQuery()
                objcmnd.Parameters.Clear()

                If objVendorRet.ContactsRetList IsNot Nothing Then

                    'Add any Vendor Contacts.

                    Dim intltemp As Integer
                    For intltemp = 0 To objVendorRet.ContactsRetList.Count - 1
                        sqlst = "Insert into tblVendorContacts ([VendorListId],[ActiveFileGUID],[LineNbr]"
                        ' LineNbr is one-based: contacts at indexes 0, 1 and 2 are stored as 1, 2
                        ' and 3. The ListID and GUID are quoted, but LineNbr goes in as a bare
                        ' number.
                        sqlval = ") values ('" & modStandardFunctions.ic(objVendorRet.ListID.GetValue.ToString) & "','" & modStandardFunctions.ic(strActiveGuid) & "'," & intltemp + 1 & ""

                        Dim objcontact As QBFC13Lib.IContactsRet = objVendorRet.ContactsRetList.GetAt(intltemp)
                        If objcontact.ListID IsNot Nothing Then
                            sqlst = sqlst & ",[VendorContactListId]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.ListID.GetValue.ToString))
                        End If

                        If objcontact.TimeCreated IsNot Nothing Then
                            sqlst = sqlst & ",[TimeCreated]"
                            sqlval = fAppendString(sqlval, objcontact.TimeCreated.GetValue.ToString)
                        End If

                        If objcontact.TimeModified IsNot Nothing Then
                            sqlst = sqlst & ",[TimeModified]"
                            sqlval = fAppendString(sqlval, objcontact.TimeModified.GetValue.ToString)
                        End If


                        If objcontact.EditSequence IsNot Nothing Then
                            sqlst = sqlst & ",[EditSequence]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.EditSequence.GetValue.ToString))
                        End If

                        If objcontact.Contact IsNot Nothing Then
                            sqlst = sqlst & ",[Contact]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.Contact.GetValue.ToString))
                        End If

                        If objcontact.Salutation IsNot Nothing Then
                            sqlst = sqlst & ",[Salutation]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.Salutation.GetValue.ToString))
                        End If

                        If objcontact.FirstName IsNot Nothing Then
                            sqlst = sqlst & ",[FirstName]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.FirstName.GetValue.ToString))
                        End If

                        If objcontact.MiddleName IsNot Nothing Then
                            sqlst = sqlst & ",[MiddleName]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.MiddleName.GetValue.ToString))
                        End If

                        If objcontact.LastName IsNot Nothing Then
                            sqlst = sqlst & ",[LastName]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.LastName.GetValue.ToString))
                        End If


                        If objcontact.JobTitle IsNot Nothing Then
                            sqlst = sqlst & ",[JobTitle]"
                            sqlval = fAppendString(sqlval, modStandardFunctions.ic(objcontact.JobTitle.GetValue.ToString))
                        End If

                        sqlst = sqlst & sqlval & ")"

                        objcmnd.CommandText = sqlst
                        objcmnd.ExecuteNonQuery()
                        sqlst = ""
                        sqlst = ""
                        sqlval = ""

                    Next intltemp

                End If

            Catch ex As VistaDBException

                ' VistaDB error 250 is treated as a duplicate vendor: the user gets a message box,
                ' the event is logged, and an ApplicationException ends the run. Any other
                ' database error is logged with the SQL text and wrapped with its error id and
                ' level message.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateVendorRecord: Duplicate Vendor detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your account mappings and then refresh again")
                    writeOutToLog(ex, False, "Duplicate Vendor detected.")

                    'quick exit
                    Throw New ApplicationException("Duplicate Vendor detected")

                End If
                writeOutToLog(ex, False, sqlst & sqlval)
                Throw New ApplicationException("Err in UpdateVendorRecord: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)

            End Try
        Catch ex As ApplicationException
            ' ApplicationExceptions from the inner handler are rethrown as they are, so they are
            ' not wrapped a second time.
            Throw

        Catch ex As Exception
            ' Any other failure is logged with whatever SQL text was built so far and wrapped,
            ' keeping the original exception as the inner one.
            writeOutToLog(ex, False, sqlst & sqlval)
            Throw New ApplicationException("Err in UpdateVendorRecord: The update Vendor program failed so the Vendor List may be out of sync!" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, ex)
        Finally
            ' Runs on every path, so the command is released even after an error. The connection
            ' passed in stays open for the next vendor.
            objcmnd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fetches one vendor by ListID straight from QuickBooks and writes nothing to the database.
    ''' Callers get Nothing for status 500, for any other failing status, and for any exception. The
    ''' two ApplicationExceptions for zero or several matches are caught by the same handler, so
    ''' they also come back as Nothing.
    ''' </summary>
    Public Function GetVendorDataByListId(ByVal ListIdToReturn As String) As QBFC13Lib.IVendorRet

        Dim q As QBFC13Lib.IMsgSetRequest
        Dim Response As QBFC13Lib.IResponse = Nothing
        Dim ResponseDetail As QBFC13Lib.IVendorRetList = Nothing
        Dim retObj As QBFC13Lib.IVendorRet = Nothing

        q = mQBFunctions.SetRequestObject(True, 13, 0)
        Try
            'Set data to the query request and append it to msgSet
            q.AppendVendorQueryRq().ORVendorListQuery.ListIDList.Add(ListIdToReturn)
            'Do the request

            If CheckQBResponseForErrors(mQBFunctions.QBConnection.DoRequests(q), mQBFunctions.MyQuickBooksCountry, Response) = False Then
                Dim statusCode As Integer = Response.StatusCode
                Dim statusMessage As String = Response.StatusMessage
                Dim statusSeverity As String = Response.StatusSeverity

                ' Only status 500 returns at once. Every other failing code leaves the Select and
                ' reaches Return retObj, which is still Nothing.
                Select Case statusCode
                    Case 500
                        Return Nothing
                    Case Else

                End Select
            Else
                ResponseDetail = Response.Detail

                ' A result is returned only when exactly one vendor comes back for the ListID.
                If ResponseDetail.Count = 1 Then
                    retObj = ResponseDetail.GetAt(0)
                ElseIf ResponseDetail.Count = 0 Then
                    Throw New ApplicationException("Unable to find Vendor information based on the listid passed.QB File is corrupted")
                Else
                    Throw New ApplicationException("Too many Vendor rows returned based on the listid passed. Report this error")
                End If

            End If

            Return retObj
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Looks up a vendor's ListID by name prefix. It returns the ListID when exactly one vendor
    ''' name starts with the text, and "notunique" for a list of any other size. It returns "error"
    ''' for status 500 or 1, for an empty detail, or for an exception while reading the response. It
    ''' returns an empty string for status 0 on the failing path or for a response of another type,
    ''' and throws for other failing codes.
    ''' </summary>
    Public Function GetVendorListid(ByVal strCompanytofind) As String
        Dim q As QBFC13Lib.IMsgSetRequest
        'Create response objects

        Dim Response As QBFC13Lib.IResponse = Nothing
        Dim ResponseListDetail As QBFC13Lib.IVendorRetList = Nothing
        Dim strvendorListid As String = ""

        'Set data to the query request and append it to msgSet
        q = mQBFunctions.SetRequestObject(True, 13, 0)
        With q.AppendVendorQueryRq
            ' StartsWith matching means "Acme" matches both "Acme" and "Acme Supply". That second
            ' match makes the result "notunique" even though an exact name exists.
            .ORVendorListQuery.VendorListFilter.ORNameFilter.NameFilter.MatchCriterion.SetValue(QBFC13Lib.ENMatchCriterion.mcStartsWith)
            .ORVendorListQuery.VendorListFilter.ORNameFilter.NameFilter.Name.SetValue(strCompanytofind)
        End With

        If CheckQBResponseForErrors(mQBFunctions.QBConnection.DoRequests(q), mQBFunctions.MyQuickBooksCountry, Response) = False Then
            Dim statusCode As Integer = Response.StatusCode
            Dim statusMessage As String = Response.StatusMessage
            Dim statusSeverity As String = Response.StatusSeverity

            Select Case statusCode
                Case 500, 1
                    Return "error"
                Case 0

                Case Else
                    Throw New Exception("Error: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & statusCode & vbCrLf & vbCrLf & "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & statusSeverity)


            End Select
        Else


            Try


                ' Uses the same type check as ParseVendorsQueryRq. Any other type skips this block
                ' and falls to the final return of an empty string.
                If Response.Type.GetValue() = 1110 Then
                    'Put vendors into the collection

                    ResponseListDetail = Response.Detail
                    If ResponseListDetail Is Nothing Then
                        Return "error"
                    ElseIf ResponseListDetail.Count = 1 Then
                        strvendorListid = ResponseListDetail.GetAt(0).ListID.GetValue
                        Return strvendorListid
                    Else

                        Return "notunique"

                    End If

                End If

            Catch ex As Exception
                writeOutToLog(ex)
                Return "error"
            End Try


        End If

        Return strvendorListid

    End Function


End Class
