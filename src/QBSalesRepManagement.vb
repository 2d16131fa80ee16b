#Region " Sales Rep Management Routines "
Imports QBFC13Lib
Imports VistaDB.Provider

''' <summary>
''' Loads sales reps from QuickBooks into tblSalesReps one rep at a time. It reports progress on
''' frmMultiStepStatus and stops on its cancel.
''' </summary>
Public Class QBSalesRepManagement
    Implements IDisposable

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private mQBSession As QBSessionManager
    Private mQBFunctions As QBFunctions
    Private WithEvents dsReadOnlyData As DataSet

    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Starts True and is set False on any failure while parsing. Nothing here resets it, so a
    ''' reused instance that failed before stops after its first record at the check in
    ''' ParseSalesRepQueryRq.
    ''' </summary>
    Private IsDataOK As Boolean = True

    Private mMultistepStatus As frmMultiStepStatus

    Public Sub setIsCanceled(c As Boolean)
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

    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)

        'initializes the class.  It needs to be called to intialize other things like access to the qb sessions.
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus

    End Sub

    ''' <summary>
    ''' An empty string fetches every rep; otherwise only reps modified since that time are fetched.
    ''' DateTime.Parse throws on an unparsable value before any request is sent. The table is never
    ''' cleared: reps missing from the response keep their existing rows, which lets a
    ''' modified-since query work as an incremental update.
    ''' </summary>
    Public Sub updateListofSalesReps(Optional ByVal strModifiedFromdatetime As String = "")

        '*****************************************************
        'This proc updates the master SalesRepsList that will be used throughout the program. 
        '******************************************************* 


        'All we need is the List object and the Status messages when we successfully
        ' or un-successfully update the transaction.  QBFS always updates existing transactions because
        'they have a unique ID 

        'Create the message set request object to hold our request
        Dim lRequestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
        Dim oAcctRq As ISalesRepQuery = lRequestMsgSet.AppendSalesRepQueryRq

        ' Parsed with the current culture.
        If strModifiedFromdatetime <> "" Then
            oAcctRq.ORListQuery.ListFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime), False)
        End If

        'Connect to quickbooks and get the  response to the query
        Dim lResponseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(lRequestMsgSet)
        Dim res As IResponse = Nothing
        If Not QBFunctions.CheckQBResponseForErrors(lResponseMsgSet, mQBFunctions.MyQuickBooksCountry, res) Then
            'Error(s) with what was returned by Quickbooks
            Dim mStatusCode = res.StatusCode
            Dim mStatusMessage = res.StatusMessage
            Dim mStatusSeverity As String = res.StatusSeverity
            Select Case mStatusCode
                ' No reps, or none modified since the given time: returns without touching
                ' tblSalesReps.
                Case 1
                    'No records available
                    mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                    Exit Sub
                Case 0
                    'success
                Case Else
                    'This needs to return to the main calling routine
                    Throw New System.Exception("Err in updateListofSalesReps: QuickBooks has returned the following important error:" & vbNewLine & vbNewLine & _
                            "StatusCode: " & mStatusCode & vbNewLine & vbNewLine & "StatusMessage: " & mStatusMessage.Replace("""""", "<empty>") & vbNewLine & vbNewLine & "StatusSeverity: " & mStatusSeverity)
            End Select
        Else

            Try
                ' Walks the whole response list rather than the single res returned by the error
                ' check.
                ParseSalesRepQueryRq(lResponseMsgSet)
            Catch ex As Exception
                Call modStandardFunctions.writeOutToLog(ex)
                Throw
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Throws ApplicationException when a response has no detail, and skips responses of any other
    ''' type.
    ''' </summary>
    Private Sub ParseSalesRepQueryRq(ByVal responseMsgSet As IMsgSetResponse)

        'Purpose:
        '  Parse the response we have received, and loop
        '  through each transaction's info

        '************************************************************
        'then update the list of SalesReps in the tmpTable
        '  Sets of transactions ListId
        '************************************************************

        'Grab all the transactions returned by the request object
        Dim oResponseList As IResponseList = responseMsgSet.ResponseList()

        Dim salesRepRetList As ISalesRepRetList
        Dim salesRepRet As ISalesRepRet

        'We are being lazy here, using a predefined ResponseType so that we don't have
        ' to manually check
        Dim rowCount As Integer = oResponseList.Count()
        Dim resp As IResponse

        Dim responseCount As Integer
        For responseCount = 0 To oResponseList.Count() - 1

            'Grab the specific response
            resp = oResponseList.GetAt(responseCount)
            'Grab all the qbReturns
            If Not resp.Detail Is Nothing Then

                Dim myDltype As Int32 = resp.Type.GetValue
                ' Responses of other types are skipped without setting IsDataOK.
                If resp.Type.GetValue() = ENResponseType.rtSalesRepQueryRs Then

                    salesRepRetList = resp.Detail

                    Dim AccountCount As Integer = 0
                    Dim mStatus As New frmStatus

                    Try

                        'now we can go node by node and order by order.
                        mMultistepStatus.MyProgressBar.Minimum = 0
                        mMultistepStatus.CurrentRecordNumber.Text = 0
                        ' Zero-based like the payroll bar: 10 reps give a maximum of 9.
                        mMultistepStatus.MyProgressBar.Maximum = salesRepRetList.Count - 1
                        mMultistepStatus.lblMaximumRecord.Text = salesRepRetList.Count - 1
                        mMultistepStatus.MyProgressBar.Value = 0
                        mMultistepStatus.MyProgressBar.Step = 1

                        mMultistepStatus.lblDataType.Text = "Extracting Sales Rep Information"
                        mMultistepStatus.Refresh()

                        For AccountCount = 0 To salesRepRetList.Count - 1
                            salesRepRet = salesRepRetList.GetAt(AccountCount)

                            If salesRepRet IsNot Nothing Then

                                Call UpdateSalesRepRecords(salesRepRet)
                                ' Stops the whole parse once IsDataOK is False.
                                If Not getIsDataOK() Then Exit Sub

                            End If

                            mMultistepStatus.MyProgressBar.PerformStep()
                            mMultistepStatus.CurrentRecordNumber.Text = AccountCount
                            mMultistepStatus.Refresh()
                            ' Lets the status form process a cancel click. Reps already written
                            ' stay in the table.
                            Application.DoEvents()

                            If mMultistepStatus.getIsCanceled() Then
                                Call setIsCanceled(True)
                                Exit Sub
                            End If

                            salesRepRet = Nothing

                        Next

                    Catch ex As ApplicationException
                        ' Both handlers set IsDataOK False before rethrowing, so a caller that
                        ' catches the exception can still test getIsDataOK.
                        Call setIsDataOK(False)
                        Call modStandardFunctions.writeOutToLog(ex, True)
                        Throw
                    Catch ex As Exception
                        Call setIsDataOK(False)
                        Call modStandardFunctions.writeOutToLog(ex)
                        'Application.log requires adminitrative privileges.  It writes to the windows event viewer
                        My.Application.Log.WriteEntry(ex.Message & vbNewLine & ex.StackTrace, TraceEventType.Error)
                        Throw
                    Finally
                        ' Also runs on the Exit Sub paths above.
                        mStatus.Close()
                        mStatus.Dispose()
                    End Try

                End If

            Else
                ' Reached only on a response the error check passed but that carries no detail.
                Call setIsDataOK(False)
                Throw New ApplicationException("No data available in the Sales Reps")
            End If '  If Not oResponseDetail Is Nothing Then 

        Next

    End Sub

    Public Sub UpdateSalesRepRecords(ByVal objSalesRepRet As ISalesRepRet)

        '**********************************************
        'Update at master table of Sales Reps
        '**********************************************

        Dim SqlCommandInsert As String = ""
        Dim SqlCommandInsertValues As String = ""
        Dim strGuid As String = ""

        Dim objConnection As New VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim objCmd As New VistaDBCommand

        ' A rep without a ListID is skipped silently and no connection is opened.
        If objSalesRepRet.ListID IsNot Nothing Then
            Try

            objConnection.Open()
            objCmd.Connection = objConnection

            'first delete any existing records to eliminate any possible duplicates
            strGuid = getActiveGuid()
            objCmd.Parameters.AddWithValue("@ListId", objSalesRepRet.ListID.GetValue.ToString)
            objCmd.Parameters.AddWithValue("@ActiveFileGUID", strGuid)
            objCmd.CommandText = "Delete from tblSalesReps where [SalesrepListId] = @ListId and ActiveFileGUID = @ActiveFileGUID"
            objCmd.ExecuteNonQuery()

            'Build the insert command into the table

            'header information goes here now. 
            SqlCommandInsert = "Insert into tblSalesReps ([SalesRepListID],[ActiveFileGUID]"
            SqlCommandInsertValues = ") values (@ListId,@ActiveFileGUID"


                ' Each optional field adds its column, its placeholder and, where needed, its
                ' parameter together, so the column list and the values list stay aligned.
                If objSalesRepRet.IsActive IsNot Nothing Then
                    SqlCommandInsert &= ",[isActive]"
                    SqlCommandInsertValues &= ",@IsActive"
                    objCmd.Parameters.AddWithValue("@IsActive", objSalesRepRet.IsActive.GetValue)
                End If

                If objSalesRepRet.TimeCreated IsNot Nothing Then
                    SqlCommandInsert &= ",[TimeCreated]"
                    SqlCommandInsertValues &= ",@TimeCreated"
                    objCmd.Parameters.AddWithValue("@TimeCreated", objSalesRepRet.TimeCreated.GetValue.ToString)
                End If

                If objSalesRepRet.TimeModified IsNot Nothing Then
                    SqlCommandInsert &= ",[TimeModified]"
                    SqlCommandInsertValues &= ",@TimeModified"
                    objCmd.Parameters.AddWithValue("@TimeModified", objSalesRepRet.TimeModified.GetValue.ToString)
                End If

                If objSalesRepRet.EditSequence IsNot Nothing Then
                    SqlCommandInsert &= ",[EditSequence]"
                    SqlCommandInsertValues &= ",@EditSequence"
                    objCmd.Parameters.AddWithValue("@EditSequence", objSalesRepRet.EditSequence.GetValue.ToString)
                End If


                If objSalesRepRet.Initial IsNot Nothing Then
                    SqlCommandInsert &= ",[Initial]"
                    SqlCommandInsertValues &= ",@Initial"
                    objCmd.Parameters.AddWithValue("@Initial", objSalesRepRet.Initial.GetValue.ToString)
                End If

                'Entity reference
                If objSalesRepRet.SalesRepEntityRef IsNot Nothing Then

                    If objSalesRepRet.SalesRepEntityRef.ListID IsNot Nothing Then
                        SqlCommandInsert &= ",[SalesRepEntityId]"
                        SqlCommandInsertValues &= ",@SalesRepEntityId"
                        objCmd.Parameters.AddWithValue("@SalesRepEntityId", objSalesRepRet.SalesRepEntityRef.ListID.GetValue.ToString)
                    End If

                    If objSalesRepRet.SalesRepEntityRef.FullName IsNot Nothing Then
                        SqlCommandInsert &= ",[SalesRepEntityName]"
                        SqlCommandInsertValues &= ",@SalesRepEntityName"
                        objCmd.Parameters.AddWithValue("@SalesRepEntityName", objSalesRepRet.SalesRepEntityRef.FullName.GetValue.ToString)
                    End If

                End If

                'finally add the command string with the actual values together for one complete sql statement
                SqlCommandInsert = SqlCommandInsert & SqlCommandInsertValues & ")"

                'insert into db
                Try
                    objCmd.CommandText = SqlCommandInsert
                    objCmd.ExecuteNonQuery()
                Catch ex As VistaDB.Diagnostic.VistaDBException
                    ' Both branches rethrow as ApplicationException. The Catch below passes that
                    ' through unwrapped, and the caller then sets IsDataOK False.
                    If ex.ErrorId = 250 Then
                        MsgBox("Err in UpdateSalesrepRecords: Duplicate SalesRep detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Employee mappings and then refresh again", MsgBoxStyle.OkOnly, Nothing)
                        Call modStandardFunctions.writeOutToLog(ex, False, "Duplicate UpdateSalesrepRecords detected.")
                        Throw New ApplicationException("Duplicate UpdateSalesrepRecords detected")
                    Else
                        ' Logs the SQL text, which holds parameter names rather than values.
                        Call modStandardFunctions.writeOutToLog(ex, False, SqlCommandInsert)
                        Throw New ApplicationException("Err in UpdateSalesrepRecords: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                    End If
                End Try

            Catch ex As ApplicationException
                ' Already logged and worded, so it is passed on unchanged.
                Throw
            Catch ex As Exception
                Call modStandardFunctions.writeOutToLog(ex)
                Throw New ApplicationException("Err in UpdateSalesrepRecords: The update SalesRep program failed so the SalesRep List may be out of sync!" & vbNewLine & ex.Message & vbNewLine & ex.StackTrace, ex)

            Finally
                objConnection.Close()

            End Try

        End If

    End Sub

End Class
#End Region
