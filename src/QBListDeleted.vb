' Fetches the records QuickBooks reports as deleted from ten list types and mirrors each one into
' the tblListofDeleted table of a VistaDB database. updateListofDeleted builds and sends the query
' through the shared QBFunctions session and checks the response. A usable response goes to
' ParseListofDeletedSiteQueryRq, which drives the progress display on the multistep status form
' and calls UpdateListOfDeletedRecords once per returned record. Each record write replaces any
' row with the same ListId and active-file GUID. A cancel on the status form stops the loop and
' sets this class's IsCanceled flag, which callers read through getIsCanceled.
Imports QBFC13Lib
Imports VistaDB.Provider

Public Class QBListDeleted

    Dim mQBSession As QBSessionManager
    Dim mQBFunctions As QBFunctions
    Dim mQBCustom As QBCustomFields
    Dim WithEvents dsReadOnlyData As DataSet
    ''' <summary>
    ''' Only the parse loop sets this to True, when the status form reports a cancel; exceptions
    ''' propagate instead of setting it.
    ''' </summary>
    Dim IsCanceled As Boolean = False 'CAPTURE IF USER CANCEL OR CANCEL BECAUSE OF ERROR
    Dim mMultistepStatus As frmMultiStepStatus
    Public iterationNumber As Integer = My.Settings.IterationCount

    Public Sub setIsCanceled(c As Boolean)
        IsCanceled = c
    End Sub

    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function


    ''' <summary>
    ''' The status form passed here must stay open while parsing runs, because its progress bar and
    ''' labels are written for every record.
    ''' </summary>
    Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)

        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus

    End Sub

    Public Sub updateListofDeleted(Optional strModifiedFromdatetime As String = "")
        Dim rsPull As IMsgSetRequest
        ' The query appended below is the only request added to this message set.
        rsPull = mQBFunctions.SetRequestObject(True, 13, 0)

        Dim lastListDeletedQuery As IListDeletedQuery
        lastListDeletedQuery = rsPull.AppendListDeletedQueryRq()

        ' Only deletions in these ten list types are requested; deleted records of any other list
        ' type never reach the table.
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtAccount)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtCustomer)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtEmployee)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtInventorySite)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtItemInventory)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtItemInventoryAssembly)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtItemNonInventory)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtItemService)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtSalesRep)
        lastListDeletedQuery.ListDelTypeList.Add(ENListDelType.ldtVendor)


        Dim rsReceive As IMsgSetResponse
        rsReceive = mQBFunctions.QBConnection.DoRequests(rsPull)

        Dim resp As IResponse = Nothing
        ' The code relies on this check setting resp in both branches. When the response is not
        ' usable, status 1 means no matching deleted records, status 0 is passed over silently,
        ' and any other code becomes an exception.
        If QBFunctions.CheckQBResponseForErrors(rsReceive, mQBFunctions.MyQuickBooksCountry, resp) = False Then
            Dim nStatusCode As Integer = resp.StatusCode
            Dim statusMessage As String = resp.StatusMessage
            Dim statusSeverity As String = resp.StatusSeverity
            If nStatusCode = 1 Then 'No Data
                mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
            ElseIf nStatusCode = 0 Then ' No Error but skipping because no change
            Else
                Throw New Exception("Err in updateListofDeleted: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf &
                                    "StatusCode: " & nStatusCode & vbCrLf & vbCrLf &
                                    "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf &
                                    "StatusSeverity: " & statusSeverity)
            End If
        Else
            Try
                ' Only a ListDeletedQuery response is parsed; any other response type leaves the
                ' table untouched.
                If resp.Type.GetValue = ENResponseType.rtListDeletedQueryRs Then
                    Dim objListofDeleted As IListDeletedRetList
                    objListofDeleted = resp.Detail
                    ParseListofDeletedSiteQueryRq(objListofDeleted)
                End If
            Catch ex As Exception
                ' Parse and write failures are logged here and rethrown so the caller still sees
                ' them.
                writeOutToLog(ex)
                Throw
            End Try
        End If

    End Sub


    Private Sub ParseListofDeletedSiteQueryRq(objListofDeleted As IListDeletedRetList)

        Dim statusWindow As New frmStatus
        Dim connectionString As String = My.Settings.dsInformationWarehouse
        ' This connection is opened only for the duration of the loop; each record write opens its
        ' own separate connection.
        Dim Connection As New VistaDBConnection(connectionString)

        Try
            Connection.Open()
            mMultistepStatus.MyProgressBar.Minimum = 0
            mMultistepStatus.CurrentRecordNumber.Text = 0
            ' The bar and the maximum label both use Count - 1 because the record counter below
            ' shows the zero-based index. For 3 records, i runs 0 to 2 and the display ends at "2
            ' of 2". With no records the loop body never runs.
            mMultistepStatus.MyProgressBar.Maximum = objListofDeleted.Count - 1
            mMultistepStatus.lblMaximumRecord.Text = objListofDeleted.Count - 1
            mMultistepStatus.MyProgressBar.Value = 0
            mMultistepStatus.MyProgressBar.Step = 1
            mMultistepStatus.lblDataType.Text = "Extracting Deleted List..."

            mMultistepStatus.lblMaximumRecord.Visible = True
            mMultistepStatus.lblOF.Visible = True
            mMultistepStatus.CurrentRecordNumber.Visible = True

            mMultistepStatus.Refresh()
            Dim i As Integer = 0
            Dim objListofDeletedRecordReturned As IListDeletedRet
            For i = 0 To objListofDeleted.Count - 1 ' read back all Entity objects

                objListofDeletedRecordReturned = objListofDeleted.GetAt(i)

                If objListofDeletedRecordReturned IsNot Nothing Then
                    UpdateListOfDeletedRecords(objListofDeletedRecordReturned)
                End If

                mMultistepStatus.MyProgressBar.PerformStep()
                mMultistepStatus.CurrentRecordNumber.Text = i
                mMultistepStatus.Refresh()

                ' Pumping messages here lets a click on the status form's cancel control be
                ' processed before getIsCanceled is checked.
                Application.DoEvents()

                If mMultistepStatus.getIsCanceled() Then
                    setIsCanceled(True)
                    ' Leaving here still runs the Finally block, so the connection and status
                    ' window are closed; records already written stay in the table.
                    Exit Sub
                End If

                objListofDeletedRecordReturned = Nothing
            Next
            Connection.Close()
        Catch ex As ApplicationException
            ' ApplicationException comes from UpdateListOfDeletedRecords with its own message and
            ' is logged with the extra flag. Any other exception is also written to the
            ' application log as a warning before being rethrown.
            writeOutToLog(ex, True)
            Throw
        Catch ex As Exception
            writeOutToLog(ex)
            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, System.Diagnostics.TraceEventType.Warning)

            Throw
        Finally
            statusWindow.Close()
            statusWindow.Dispose()
            Connection.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Writes one record as a delete followed by an insert keyed on ListId and the active file
    ''' GUID. A record without a ListID is skipped with no write and no error.
    ''' </summary>
    Public Sub UpdateListOfDeletedRecords(objListofDeletedRecordReturned As IListDeletedRet)

        Dim tmpListofDeletedRecord As String = ""
        Dim tmpListofDeletedRecordValues As String = ""

        Dim Connection As New VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim Command As New VistaDBCommand
        Dim GUID As String = ""

        If objListofDeletedRecordReturned.ListID IsNot Nothing Then 'Primary Key Exists
            Try
            Connection.Open()
            Command.Connection = Connection
            ' The GUID is fetched once and used for both statements, so the delete and the insert
            ' target the same company-file scope.
            GUID = getActiveGuid()
            Command.CommandText = "Delete from tblListofDeleted where [ListId] = @ListId and ActiveFileGUID = @ActiveFileGUID"
            Command.Parameters.AddWithValue("@ListId", objListofDeletedRecordReturned.ListID.GetValue.ToString)
            Command.Parameters.AddWithValue("@ActiveFileGUID", GUID)
            Command.ExecuteNonQuery()
            ' The command object is reused for the insert, so the delete's parameters are cleared
            ' and the two key parameters are added again.
            Command.Parameters.Clear()


                ' Column and value lists are built in parallel, and each optional field is added
                ' only when QuickBooks returned it. With only TimeCreated and FullName present,
                ' the SQL reads: Insert into tblListofDeleted
                ' ([ListId],[ActiveFileGUID],[TimeCreated],[FullName]) values
                ' (@ListId,@ActiveFileGUID,@TimeCreated,@FullName).
                tmpListofDeletedRecord = "Insert into tblListofDeleted ([ListId],[ActiveFileGUID]"
                tmpListofDeletedRecordValues = ") values (@ListId,@ActiveFileGUID"
                Command.Parameters.AddWithValue("@ListId", objListofDeletedRecordReturned.ListID.GetValue.ToString)
                Command.Parameters.AddWithValue("@ActiveFileGUID", GUID)

                If objListofDeletedRecordReturned.TimeCreated IsNot Nothing Then
                    tmpListofDeletedRecord = tmpListofDeletedRecord + ",[TimeCreated]"
                    tmpListofDeletedRecordValues = tmpListofDeletedRecordValues + ",@TimeCreated"
                    ' Values are stored as the text from ToString, so the format of the date and
                    ' time follows the current culture.
                    Command.Parameters.AddWithValue("@TimeCreated", objListofDeletedRecordReturned.TimeCreated.GetValue.ToString)
                End If

                If objListofDeletedRecordReturned.TimeDeleted IsNot Nothing Then
                    tmpListofDeletedRecord = tmpListofDeletedRecord + ",[TimeDeleted]"
                    tmpListofDeletedRecordValues = tmpListofDeletedRecordValues + ",@TimeDeleted"
                    Command.Parameters.AddWithValue("@TimeDeleted", objListofDeletedRecordReturned.TimeDeleted.GetValue.ToString)
                End If

                If objListofDeletedRecordReturned.ListDelType IsNot Nothing Then
                    tmpListofDeletedRecord = tmpListofDeletedRecord + ",[ListDelType]"
                    tmpListofDeletedRecordValues = tmpListofDeletedRecordValues + ",@ListDelType"
                    Command.Parameters.AddWithValue("@ListDelType", objListofDeletedRecordReturned.ListDelType.GetValue.ToString)
                End If

                If objListofDeletedRecordReturned.FullName IsNot Nothing Then
                    tmpListofDeletedRecord = tmpListofDeletedRecord + ",[FullName]"
                    tmpListofDeletedRecordValues = tmpListofDeletedRecordValues + ",@FullName"
                    Command.Parameters.AddWithValue("@FullName", objListofDeletedRecordReturned.FullName.GetValue.ToString)
                End If


                tmpListofDeletedRecord = tmpListofDeletedRecord + tmpListofDeletedRecordValues + ")"

                Try
                    Command.CommandText = tmpListofDeletedRecord
                    Command.ExecuteNonQuery()
                Catch ex As VistaDB.Diagnostic.VistaDBException
                    ' Both branches raise ApplicationException, so the outer handler rethrows it
                    ' unchanged instead of wrapping it again.
                    If ex.ErrorId = 250 Then ' Duplicate Key Record.....this is trouble because it means we are not wiping out old records......lots of potential trouble here since we probably are working on wrong file
                        MsgBox("Err in UpdateListOfDeletedRecords: Duplicate listofDeleted records detected. This indicates you probably are using more than a single quickbooks file.")
                        writeOutToLog(ex, False, "Duplicate listofDeleted detected.")
                        Throw New ApplicationException("Duplicate listofDeleted detected")
                    Else
                        writeOutToLog(ex, False, tmpListofDeletedRecord)
                        Throw New ApplicationException("Err in UpdateListOfDeletedRecords: SQL error # " + ex.ErrorId.ToString + " Message " + ex.LevelMessage, ex)
                    End If
                End Try

            Catch ex As ApplicationException
                ' ApplicationException already carries a descriptive message and is passed up as
                ' is.
                Throw
            Catch ex As Exception
                writeOutToLog(ex)
                ' Any other failure, such as opening the connection, getting the GUID or running
                ' the delete, is logged and wrapped with its stack trace.
                Throw New ApplicationException("Err in UpdateItemInventorySiteRecords: The update Inventory Site program failed so the InventorySite List may be out of sync!" + vbCrLf + ex.Message + vbCrLf + ex.StackTrace, ex)
            Finally
                ' The connection is closed on every path through the ListID branch, including
                ' after an exception.
                Connection.Close()
            End Try
        End If
    End Sub

End Class
