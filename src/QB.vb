' Mirrors QuickBooks custom field definitions, custom field values and the employee list into the
' local VistaDB warehouse, and writes custom field values back to QuickBooks. Each import builds a
' QBFC request through the shared QBFunctions object and sends it over its connection. It then
' checks the response status, walks the returned list and writes rows tagged with the active file
' GUID. QBEmployeeManagement drives the employee import: updateListofEmployees queries,
' ParseEmployeeQueryRq loops with progress and cancel checks on the multistep status form, and
' UpdateEmployeeRecords replaces each employee row, handing each custom field value to its own
' QBCustomFields instance. Database errors are wrapped in ApplicationException, and outer layers
' rethrow that type unchanged so the first message survives.
Option Strict Off
Option Explicit On

Imports System.IO
Imports QBFC13Lib
Imports VistaDB.Provider
Imports ObraLio.modDBFunctions


Public Class QBCustomFields

    Dim mQBFunctions As QBFunctions
    Private WithEvents dsReadOnlyData As DataSet

    ''' <summary>
    ''' The cancel flag is only stored and returned by this class, for callers to set and read.
    ''' </summary>
    Dim IsCanceled As Boolean = False
    Dim mMultistepStatus As frmMultiStepStatus
    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub

    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function
    ''' <summary>
    ''' Every request goes through the QBConnection of the QBFunctions passed in, so it must be
    ''' connected before any request method is called; the status form may be left out.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, Optional ByVal lMultistepStatus As frmMultiStepStatus = Nothing)
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus
    End Sub
    ''' <summary>
    ''' Fetches the custom field definitions for owner ID "0" and rebuilds the definition tables
    ''' from them. A status code of 1 is only logged, leaving the tables as they were; any other
    ''' nonzero code, or any failure while walking the list, ends in an ApplicationException
    ''' carrying the original.
    ''' </summary>
    Public Sub DoDataExtDefQuery()
        Try
            'Add request to message set to look up custom field definitions
            Dim requestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
            Dim responseMsgSet As IMsgSetResponse = Nothing
            Dim DataExtDefRq As IDataExtDefQuery
            DataExtDefRq = requestMsgSet.AppendDataExtDefQueryRq()
            ' Only definitions owned by ID "0" are requested; UpdateCustomField writes values
            ' under the same owner ID 0.
            DataExtDefRq.ORDataExtDefQuery.OwnerIDList.Add("0")
            responseMsgSet = mQBFunctions.QBConnection.DoRequests(requestMsgSet)

            Dim response As IResponse = Nothing
            ' response is passed to the check and its status is read afterwards; when the check
            ' reports no error, response is expected to hold the definition list.
            If QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, response) = False Then
                Dim statusCode As Integer = response.StatusCode
                Dim statusMessage As String = response.StatusMessage
                Dim statusSeverity As String = response.StatusSeverity
                If (statusCode = 1) Then
                    writeOutToLog("No Custom fields in this file!")
                ElseIf statusCode <> 0 Then
                    ' The Replace swaps a pair of double quotes for "<empty>" so a blank message
                    ' stays visible in the error text.
                    Throw New Exception("Error: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                                "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                                "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                                "StatusSeverity: " & statusSeverity)
                End If
            Else
                ' A response of any other type is ignored without error and the tables are left
                ' untouched.
                If response.Type.GetValue = ENResponseType.rtDataExtDefQueryRs Then
                    Dim detail As IDataExtDefRetList = response.Detail
                    WalkDataExtDefRet(detail)
                End If
            End If
        Catch ex As Exception
            ' Any failure here, including the status exception above, is logged and rewrapped, so
            ' callers always see an ApplicationException.
            writeOutToLog(ex)
            Throw New ApplicationException("Err in Custom DoDataExtDefQuery: The update Custom program failed so the Custom List may be out of sync!" + vbCrLf + ex.Message & vbCrLf & ex.StackTrace, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the custom_field_definition contents with one row per definition in the list. A
    ''' Nothing list does nothing at all; an empty list still truncates both tables and inserts
    ''' nothing.
    ''' </summary>
    Public Sub WalkDataExtDefRet(ByVal DataExtDefRetlist As QBFC13Lib.IDataExtDefRetList)

        If Not DataExtDefRetlist Is Nothing Then
            Dim mDBConn As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
            Dim mDBCmd As New VistaDB.Provider.VistaDBCommand()

            Dim strSql As String
            Dim OwnerID As String = ""
            Dim DataExtId As Integer
            Dim DataExtName As String
            Dim DataExtTypename As String
            Dim DataExtType As ENDataExtType
            Dim AssignedToCustomer As Boolean
            Dim AssignedToVendor As Boolean
            Dim AssignedToEmployee As Boolean
            Dim DataExtListRequire As Boolean
            Dim DataExtTxnRequire As Boolean
            Dim DataExtFormatString As String

            AssignedToCustomer = False
            AssignedToVendor = False
            AssignedToEmployee = False

            Dim DataExtDefRet As IDataExtDefRet


            ' Both the permanent and temporary copies are truncated before any insert and outside
            ' the Try, so a failure partway through the loop leaves only the rows inserted so far,
            ' and a truncate failure escapes without the wrapping below.
            ExecuteSqlInPermDB("truncate table custom_field_definition", False)
            ExecuteSqlinTempDB("truncate table custom_field_definition", "default")

            Try
                For i = 0 To DataExtDefRetlist.Count - 1
                    DataExtDefRet = DataExtDefRetlist.GetAt(i)
                    OwnerID = ""
                    ' When OwnerID is absent the empty string set just above is kept, so an owner
                    ' from the previous definition never carries over.
                    If Not IsNothing(DataExtDefRet.OwnerID) Then
                        OwnerID = DataExtDefRet.OwnerID.GetValue() ' owner id comes up empty when we are dealing with a company level custom field
                    End If
                    DataExtId = DataExtDefRet.DataExtID.GetValue
                    DataExtName = DataExtDefRet.DataExtName.GetValue
                    DataExtTypename = DataExtDefRet.DataExtType.GetValue
                    ' Only customer, employee and vendor entries set a flag; other object types
                    ' are ignored, and a definition with no assign-to list keeps all three False.
                    If Not IsNothing(DataExtDefRet.AssignToObjectList) Then
                        Dim AssignToObjectList As ENAssignToObject
                        Dim AllOfAssignToObjectList As IENAssignToObjectList
                        'Sample here shows retrieving entire AssignToObjectList
                        'But here, we will only find out if it is assigned to a customer, a vendor, or an employee
                        AllOfAssignToObjectList = DataExtDefRet.AssignToObjectList

                        For o = 0 To AllOfAssignToObjectList.Count - 1
                            AssignToObjectList = AllOfAssignToObjectList.GetAt(o)

                            Select Case AssignToObjectList
                                Case ENAssignToObject.atoCustomer
                                    AssignedToCustomer = True
                                Case ENAssignToObject.atoEmployee
                                    AssignedToEmployee = True
                                Case ENAssignToObject.atoVendor
                                    AssignedToVendor = True
                            End Select
                        Next o
                    End If
                    ' These three getters are called without a Nothing check, so every definition
                    ' is expected to carry them.
                    DataExtListRequire = DataExtDefRet.DataExtListRequire.GetValue
                    DataExtTxnRequire = DataExtDefRet.DataExtTxnRequire.GetValue
                    DataExtFormatString = DataExtDefRet.DataExtFormatString.GetValue
                    ' DataExtId and the five booleans are concatenated into the SQL text, the
                    ' booleans as True or False; the strings go in as parameters. Example: ID 5
                    ' assigned to customers only, list-required and not txn-required, gives
                    ' values(@ActiveFileGUID,@OwnerID,5,@DataExtName,@DataExtType,True,False,False,True,False,@DataExtFormatString).
                    strSql = "insert into custom_field_definition ([ActiveFileGUID],[OwnerID],[DataExtId],[DataExtName],[DataExtType],[AssignedToCustomer],[AssignedToVendor],[AssignedToEmployee],[DataExtListRequire],[DataExtTxnRequire],[DataExtFormatString]) values(" & _
                       "@ActiveFileGUID," & _
                        "@OwnerID," & _
                       DataExtId & "," & _
                       "@DataExtName," & _
                       "@DataExtType," & _
                       AssignedToCustomer & "," & _
                       AssignedToVendor & "," & _
                       AssignedToEmployee & "," & _
                       DataExtListRequire & "," & _
                       DataExtTxnRequire & "," & _
                       "@DataExtFormatString" & _
                       ")"
                    mDBConn.Open()
                    mDBCmd.Connection = mDBConn
                    mDBCmd.CommandText = strSql
                    ' The same command object is reused for every definition, so its parameters
                    ' are cleared each pass; otherwise AddWithValue would add the same names
                    ' again.
                    mDBCmd.Parameters.Clear()
                    mDBCmd.Parameters.AddWithValue("@ActiveFileGUID", getActiveGuid())
                    mDBCmd.Parameters.AddWithValue("@OwnerID", OwnerID)
                    mDBCmd.Parameters.AddWithValue("@DataExtName", DataExtName)
                    mDBCmd.Parameters.AddWithValue("@DataExtType", DataExtTypename)
                    mDBCmd.Parameters.AddWithValue("@DataExtFormatString", DataExtFormatString)
                    mDBCmd.ExecuteNonQuery()
                    ' The flags are reset after each insert because the assign-to loop only ever
                    ' sets them True; without this, a definition assigned to customers would leave
                    ' AssignedToCustomer True for the next definition too.
                    AssignedToCustomer = False
                    AssignedToVendor = False
                    AssignedToEmployee = False

                Next i
            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' ErrorId 250 is shown in a message box and rethrown as a bare
                ' ApplicationException; any other VistaDB error is logged with the SQL text and
                ' wrapped with its number and message.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in Custom WalkDataExtDefRet. ")
                    writeOutToLog(ex, False, "Custom WalkDataExtDefRet.")
                    Throw New ApplicationException("Custom WalkDataExtDefRet.")
                Else
                    writeOutToLog(ex, True, strSql)
                    Throw New ApplicationException("Err in Custom WalkDataExtDefRet: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            Catch exAppl As ApplicationException
                ' ApplicationExceptions raised above are rethrown untouched so the general handler
                ' below does not wrap them a second time.
                Throw
            Catch ex As Exception
                writeOutToLog(ex)
                Throw New ApplicationException("Err in UpdateCustomRecord: The update Custom program failed so the Custom List may be out of sync!" + vbCrLf + ex.Message & vbCrLf & ex.StackTrace, ex)
            Finally
                mDBConn.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Stores one custom field value for a list record: deletes any row with the same source,
    ''' active file, list ID and field name, then inserts the new value, so a re-import replaces
    ''' rather than duplicates. Returns the empty string and writes nothing when the value has no
    ''' OwnerID; on the storing path no return value is assigned, so the result is Nothing.
    ''' </summary>
    Public Function ParseCustomField(ByVal DataExtRet As IDataExtRet, ByVal ListId As String, ByVal Source As String) As String
        Dim strCustomField As String
        Dim JeId As String, DataExtName As String, DataExtValue As String
        Dim DataExtType As ENDataExtType
        Dim mDBConn As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim mDBCmd As New VistaDB.Provider.VistaDBCommand()
        Try
            If Not IsNothing(DataExtRet.OwnerID) Then
                JeId = DataExtRet.OwnerID.GetValue
                DataExtName = ic(DataExtRet.DataExtName.GetValue)
                DataExtValue = ic(DataExtRet.DataExtValue.GetValue)
                DataExtType = DataExtRet.DataExtType.GetValue


                Select Case DataExtType

                    Case ENDataExtType.detAMTTYPE

                    Case ENDataExtType.detDATETIMETYPE

                    Case ENDataExtType.detINTTYPE

                    Case ENDataExtType.detPERCENTTYPE

                    Case ENDataExtType.detPRICETYPE

                    Case ENDataExtType.detQUANTYPE

                    Case ENDataExtType.detSTR1024TYPE

                    Case ENDataExtType.detSTR255TYPE

                End Select

                mDBConn.Open()
                mDBCmd.Connection = mDBConn
                mDBCmd.CommandText = "Delete from Custom_Field_Data where [sourceEntry] = @Source and ActiveFileGUID = @ActiveFileGUID and listId = @ListId and DataExtName = @DataExtName"
                ' The four delete parameters stay on the command and are reused by the insert,
                ' which adds only OwnerID and DataExtValue.
                mDBCmd.Parameters.AddWithValue("@Source", Source)
                mDBCmd.Parameters.AddWithValue("@ActiveFileGUID", getActiveGuid())
                mDBCmd.Parameters.AddWithValue("@ListId", ListId)
                mDBCmd.Parameters.AddWithValue("@DataExtName", DataExtName)
                mDBCmd.ExecuteNonQuery()


                mDBConn.Open()
                mDBCmd.Connection = mDBConn
                ' The insert text is only built here; it runs in the inner Try below, where
                ' VistaDB errors get their own handling.
                strCustomField = "Insert into Custom_Field_Data  ([ActiveFileGUID],[SourceEntry],[ListId],[OwnerID],[DataExtName],[DataExtValue])" & _
                                         "values (@ActiveFileGUID,@Source,@ListId,@OwnerID,@DataExtName,@DataExtValue)"
                ' JeId is the OwnerID of the value and fills the OwnerID column.
                mDBCmd.Parameters.AddWithValue("@OwnerID", JeId)
                mDBCmd.Parameters.AddWithValue("@DataExtValue", DataExtValue)
            Else
                ParseCustomField = ""
                Exit Function
            End If


            Try
                mDBCmd.CommandText = strCustomField

                mDBCmd.ExecuteNonQuery()
            Catch ex As VistaDB.Diagnostic.VistaDBException
                ' ErrorId 250 is reported as a duplicate record; other errors are logged with the
                ' insert text and wrapped with the VistaDB error number.
                If ex.ErrorId = 250 Then
                    MsgBox("Err in UpdateCustomRecord: Duplicate Record Detected. ")
                    writeOutToLog(ex, False, "Duplicate Record detected.")
                    Throw New ApplicationException("Duplicate Record detected")
                Else
                    writeOutToLog(ex, False, strCustomField)
                    Throw New ApplicationException("Err in UpdateCustom Record: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                End If
            End Try
        Catch exAppl As ApplicationException
            ' Exceptions already converted to ApplicationException pass through; anything else is
            ' logged and wrapped with the out-of-sync message.
            Throw
        Catch ex As Exception
            writeOutToLog(ex)
            Throw New ApplicationException("Err in UpdateCustomRecord: The update Custom program failed so the Custom List may be out of sync!" + vbCrLf + ex.Message & vbCrLf & ex.StackTrace, ex)
        Finally
            mDBConn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Writes one custom field value back to QuickBooks through a DataExtMod request for owner ID
    ''' 0. objType picks the list type; the record reference is set only when strListId is given,
    ''' and its FullName is then set to the field name. A nonzero status after a failed check
    ''' becomes an exception, which is logged and rethrown as is.
    ''' </summary>
    Public Sub UpdateCustomField(strfieldname As String, strnewvalue As String, objType As ENListDataExtType, Optional strListId As String = "")


        Try
            Dim requestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
            Dim DataExtModRq As IDataExtMod
            DataExtModRq = requestMsgSet.AppendDataExtModRq()
            ' Owner ID 0 matches the "0" used when definitions and employees are queried.
            DataExtModRq.OwnerID.SetValue(0)
            DataExtModRq.DataExtName.SetValue(strfieldname)
            DataExtModRq.ORListTxn.ListDataExt.ListDataExtType.SetValue(objType)
            If strListId <> "" Then
                DataExtModRq.ORListTxn.ListDataExt.ListObjRef.ListID.SetValue(strListId)
                DataExtModRq.ORListTxn.ListDataExt.ListObjRef.FullName.SetValue(strfieldname)
            End If
            DataExtModRq.DataExtValue.SetValue(strnewvalue)

            Dim responseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(requestMsgSet)
            'Save the response
            Dim response As IResponse = Nothing

            ' When the check returns True the request counts as successful and nothing more is
            ' read from the response.
            If Not QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, response) Then

                Dim statusCode As Integer = response.StatusCode
                Dim statusMessage As String = response.StatusMessage
                Dim statusSeverity As String = response.StatusSeverity
                If statusCode <> 0 Then
                    Throw New Exception("Err in UpdateGuidInQuickBooksFile: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                            "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                            "StatusSeverity: " & statusSeverity)
                End If


            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in UpdateGuidInQuickBooksFile: ")
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sends the same request as UpdateCustomField with the list type fixed to employee and ListID
    ''' always set, so an empty strListId is sent as given rather than omitted.
    ''' </summary>
    Public Sub UpdateCustomFieldEmployee(strListId As String, strfieldname As String, strnewvalue As String)

        Try
            Dim requestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
            Dim DataExtModRq As IDataExtMod
            DataExtModRq = requestMsgSet.AppendDataExtModRq()
            DataExtModRq.OwnerID.SetValue(0)
            DataExtModRq.DataExtName.SetValue(strfieldname)
            DataExtModRq.ORListTxn.ListDataExt.ListDataExtType.SetValue(ENListDataExtType.ldetEmployee)
            DataExtModRq.ORListTxn.ListDataExt.ListObjRef.ListID.SetValue(strListId)

            DataExtModRq.ORListTxn.ListDataExt.ListObjRef.FullName.SetValue(strfieldname)
            DataExtModRq.DataExtValue.SetValue(strnewvalue)

            Dim responseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(requestMsgSet)
            'Save the response
            Dim response As IResponse = Nothing

            If Not QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, response) Then

                Dim statusCode As Integer = response.StatusCode
                Dim statusMessage As String = response.StatusMessage
                Dim statusSeverity As String = response.StatusSeverity
                If statusCode <> 0 Then
                    Throw New Exception("Err in UpdateGuidInQuickBooksFile: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                            "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                            "StatusSeverity: " & statusSeverity)
                End If


            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in UpdateGuidInQuickBooksFile: ")
            Throw
        End Try
    End Sub

End Class

''' <summary>
''' Runs the employee import into tblEmployees. IsCanceled records that the user canceled on the
''' status form, and IsDataOK starts True and is cleared when a record fails or a response has no
''' detail; callers read both through the getters once the import returns.
''' </summary>
Public Class QBEmployeeManagement : Implements IDisposable

    Private disposedValue As Boolean   ' To detect redundant calls

    Private mQBSession As QBSessionManager
    Private mQBFunctions As QBFunctions
    Private mQBCustom As QBCustomFields
    Private WithEvents dsReadOnlyData As DataSet
    Dim IsCanceled As Boolean = False
    Dim IsDataOK As Boolean = True
    Dim mMultistepStatus As frmMultiStepStatus
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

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
    ''' The status form is required here: the import writes progress to it and reads its cancel
    ''' flag. A QBCustomFields helper sharing the same QBFunctions is created for the employees'
    ''' custom field values.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions

        mQBCustom = New QBCustomFields(mQBFunctions, lMultistepStatus)
        mMultistepStatus = lMultistepStatus
    End Sub

    ''' <summary>
    ''' Queries employees for owner ID "0", optionally only those modified since
    ''' strModifiedFromdatetime, and hands the response to ParseEmployeeQueryRq. A status code of 1
    ''' marks the step "NO DATA!" as complete and returns; any other nonzero code throws.
    ''' </summary>
    Public Sub updateListofEmployees(Optional ByVal strModifiedFromdatetime As String = "")
        Dim requestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

        Dim EmployeeQueryRq As IEmployeeQuery
        EmployeeQueryRq = requestMsgSet.AppendEmployeeQueryRq()
        EmployeeQueryRq.OwnerIDList.Add("0")

        '' Set optional modified-from filter
        If strModifiedFromdatetime <> "" Then
            ' A non-empty string must be parseable by DateTime.Parse, or a FormatException is
            ' thrown before any request is sent.
            EmployeeQueryRq.ORListQuery.ListFilter.FromModifiedDate.SetValue(DateTime.Parse(strModifiedFromdatetime), False)
        End If

        '' Do the request and get the response message set object
        Dim responseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(requestMsgSet)

        Dim response As IResponse = Nothing
        If QBFunctions.CheckQBResponseForErrors(responseMsgSet, mQBFunctions.MyQuickBooksCountry, response) = False Then
            Dim statusCode As Integer = response.StatusCode
            Dim statusMessage As String = response.StatusMessage
            Dim statusSeverity As String = response.StatusSeverity
            If statusCode = 1 Then
                Me.mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                Exit Sub

            ElseIf statusCode <> 0 Then
                Throw New Exception("Err in updateListofEmployees: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                            "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                            "StatusSeverity: " & statusSeverity)
            End If
        Else
            ' Exceptions from parsing are logged here and rethrown unchanged.
            Try
                ParseEmployeeQueryRq(responseMsgSet)
            Catch ex As Exception
                writeOutToLog(ex)
                Throw
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Walks every response in the set: employee query responses are imported record by record,
    ''' other types are skipped, and a response with no detail clears IsDataOK and stops the import
    ''' with an ApplicationException.
    ''' </summary>
    Private Sub ParseEmployeeQueryRq(ByVal responseMsgSet As IMsgSetResponse)
        Dim respList As IResponseList = responseMsgSet.ResponseList

        Dim ictr As Integer = respList.Count
        For i = 0 To respList.Count - 1
            Dim lResp As IResponse = respList.GetAt(i)
            If Not lResp.Detail Is Nothing Then
                Dim lType As ENResponseType = lResp.Type.GetValue

                If lResp.Type.GetValue = ENResponseType.rtEmployeeQueryRs Then
                    Dim EmployeeRetList As IEmployeeRetList = lResp.Detail
                    Dim j As Integer = 0
                    Dim dlg As frmStatus = New frmStatus()

                    Try

                        ' The bar runs from 0 to Count - 1 and the record label shows the
                        ' zero-based index, so for 5 employees both labels read 4 after the last
                        ' record.
                        mMultistepStatus.MyProgressBar.Minimum = 0
                        mMultistepStatus.CurrentRecordNumber.Text = 0
                        mMultistepStatus.MyProgressBar.Maximum = EmployeeRetList.Count - 1
                        mMultistepStatus.lblMaximumRecord.Text = EmployeeRetList.Count - 1
                        mMultistepStatus.MyProgressBar.Value = 0
                        mMultistepStatus.MyProgressBar.Step = 1
                        mMultistepStatus.lblDataType.Text = "Extracting Employee List..."

                        mMultistepStatus.Refresh()

                        For j = 0 To EmployeeRetList.Count - 1

                            Dim objEmpRet As IEmployeeRet = EmployeeRetList.GetAt(j)
                            If Not objEmpRet Is Nothing Then
                                UpdateEmployeeRecords(objEmpRet)
                                ' Stops quietly, without an exception, if IsDataOK has been
                                ' cleared; UpdateEmployeeRecords itself signals failure by
                                ' throwing.
                                If Not getIsDataOK() Then
                                    Exit Sub
                                End If
                            End If
                            ' Update progress bar

                            mMultistepStatus.MyProgressBar.PerformStep()
                            mMultistepStatus.CurrentRecordNumber.Text = j
                            mMultistepStatus.Refresh()
                            ' DoEvents lets the form handle a Cancel click; the form's flag is
                            ' then copied into IsCanceled and the loop exits, keeping the records
                            ' already imported.
                            Application.DoEvents()
                            If mMultistepStatus.getIsCanceled Then
                                Me.setIsCanceled(True)
                                Exit Sub
                            End If
                            objEmpRet = Nothing

                        Next
                    Catch exAppl As ApplicationException
                        writeOutToLog(exAppl, True)
                        setIsDataOK(False)
                        Throw
                    Catch ex As Exception
                        writeOutToLog(ex)
                        setIsDataOK(False)
                        My.Application.Log.WriteEntry(ex.Message & vbCrLf _
                   & ex.StackTrace, TraceEventType.Error)
                        Throw
                    Finally
                        ' The dialog is closed and disposed on every exit from the loop, including
                        ' the early Exit Sub returns.
                        dlg.Close()
                        dlg.Dispose()
                    End Try
                Else
                    Continue For
                End If
            Else
                ' this is where the progress bar needs to hit 100 percent and we should bail as there is no data to pull
                setIsDataOK(False)
                Throw New ApplicationException("No data available in the Employees")

            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces one employee's row in tblEmployees for the active file, building the insert column
    ''' by column so only fields present in the QuickBooks record are written, and stores the
    ''' employee's custom field values through ParseCustomField.
    ''' </summary>
    Public Sub UpdateEmployeeRecords(ByVal objEmpRet As IEmployeeRet)
        Dim _id As Integer
        Dim strCommand As String = ""
        Dim strSql As String = ""
        Dim strFullSql As String = ""
        Dim ActiveFileGuid As String = ""

        Dim mDBConn As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim mDBCmd As New VistaDB.Provider.VistaDBCommand()
        'this is the fullname
        Dim lvFirstName As String = ""
        Dim lvMiddleName As String = ""
        Dim lvLastName As String = ""
        ' A record without a ListID writes nothing and opens no connection.
        If Not objEmpRet.ListID Is Nothing Then

            Try
            mDBConn.Open()
            mDBCmd.Connection = mDBConn
            ActiveFileGuid = getActiveGuid()
            ' The employee's row for this file is deleted before the insert, so a repeated import
            ' replaces it. The delete runs before the insert, so if the insert then fails the
            ' old row is already gone. Its two parameters stay on the command and are reused by
            ' the insert.
            mDBCmd.CommandText = "Delete from tblEmployees where [EmployeeListId] = @EmployeeListId and ActiveFileGUID = @ActiveFileGUID"
            mDBCmd.Parameters.AddWithValue("@EmployeeListId", objEmpRet.ListID.GetValue.ToString)
            mDBCmd.Parameters.AddWithValue("@ActiveFileGUID", ActiveFileGuid)
            mDBCmd.ExecuteNonQuery()

            ' strFullSql collects the columns and strSql the matching values; each optional field
            ' appends to both in the same order so they stay aligned. Example: a record whose only
            ' optional field is FirstName gives Insert into tblEmployees
            ' ([EmployeeListID],[ActiveFileGUID],[FirstName],[EmployeeFullName],[EmployeeFullNameL])
            ' values
            ' (@EmployeeListId,@ActiveFileGUID,@FirstName,@EmployeeFullName,@EmployeeFullNameL).
            strFullSql = "Insert into tblEmployees ([EmployeeListID],[ActiveFileGUID]"
            strSql = ") values (@EmployeeListId,@ActiveFileGUID"


                If Not objEmpRet.TimeCreated Is Nothing Then
                    strFullSql &= ",[TimeCreated]"
                    strSql &= ",@TimeCreated"
                    mDBCmd.Parameters.AddWithValue("@TimeCreated", objEmpRet.TimeCreated.GetValue.ToString())
                End If

                If Not objEmpRet.TimeModified Is Nothing Then
                    strFullSql &= ",[TimeModified]"
                    strSql &= ",@TimeModified"
                    mDBCmd.Parameters.AddWithValue("@TimeModified", objEmpRet.TimeModified.GetValue.ToString())
                End If

                If Not objEmpRet.EditSequence Is Nothing Then
                    strFullSql &= ",[EditSequence]"
                    strSql &= ",@EditSequence"
                    mDBCmd.Parameters.AddWithValue("@EditSequence", objEmpRet.EditSequence.GetValue.ToString())

                End If

                If Not objEmpRet.IsActive Is Nothing Then
                    strFullSql &= ",[isActive]"
                    ' IsActive goes into the SQL text as True or False rather than as a parameter.
                    strSql &= "," & objEmpRet.IsActive.GetValue.ToString()
                End If

                If Not objEmpRet.Salutation Is Nothing Then
                    strFullSql &= ",[Salutation]"
                    strSql &= ",@Salutation"
                    mDBCmd.Parameters.AddWithValue("@Salutation", objEmpRet.Salutation.GetValue.ToString())
                End If

                If Not objEmpRet.FirstName Is Nothing Then
                    strFullSql &= ",[FirstName]"
                    strSql &= ",@FirstName"
                    mDBCmd.Parameters.AddWithValue("@FirstName", objEmpRet.FirstName.GetValue.ToString())

                    ' The name parts are also kept for the two full-name columns built after the
                    ' custom fields.
                    lvFirstName = objEmpRet.FirstName.GetValue.ToString()
                End If

                If Not objEmpRet.MiddleName Is Nothing Then
                    strFullSql &= ",[MiddleName]"
                    strSql &= ",@MiddleName"
                    mDBCmd.Parameters.AddWithValue("@MiddleName", objEmpRet.MiddleName.GetValue.ToString())

                    lvMiddleName = objEmpRet.MiddleName.GetValue.ToString()
                End If

                If Not objEmpRet.LastName Is Nothing Then
                    strFullSql &= ",[LastName]"
                    strSql &= ",@LastName"
                    mDBCmd.Parameters.AddWithValue("@LastName", objEmpRet.LastName.GetValue.ToString())

                    lvLastName = objEmpRet.LastName.GetValue.ToString()
                End If

                If Not objEmpRet.JobTitle Is Nothing Then
                    strFullSql &= ",[JobTitle]"
                    strSql &= ",@JobTitle"
                    mDBCmd.Parameters.AddWithValue("@JobTitle", objEmpRet.JobTitle.GetValue.ToString())
                End If
                If Not objEmpRet.Department Is Nothing Then
                    strFullSql &= ",[Department]"
                    strSql &= ",@Department"
                    mDBCmd.Parameters.AddWithValue("@Department", objEmpRet.Department.GetValue.ToString())
                End If

                ' Supervisor ID and name are each written only when present, so a reference
                ' carrying just one of them fills one column.
                If Not objEmpRet.SupervisorRef Is Nothing Then
                    If Not objEmpRet.SupervisorRef.ListID Is Nothing Then
                        strFullSql &= ",[SuperVisorId]"
                        strSql &= ",@SuperVisorId"
                        mDBCmd.Parameters.AddWithValue("@SuperVisorId", objEmpRet.SupervisorRef.ListID.GetValue.ToString())
                    End If
                    If Not objEmpRet.SupervisorRef.FullName Is Nothing Then
                        strFullSql &= ",[SuperVisorName]"
                        strSql &= ",@SuperVisorName"
                        mDBCmd.Parameters.AddWithValue("@SuperVisorName", objEmpRet.SupervisorRef.FullName.GetValue.ToString())
                    End If
                End If

                If Not objEmpRet.EmployeeType Is Nothing Then
                    strFullSql &= ",[EmployeeType]"
                    strSql &= ",@EmployeeType"
                    mDBCmd.Parameters.AddWithValue("@EmployeeType", objEmpRet.EmployeeType.GetValue.ToString())
                End If

                If Not objEmpRet.AccountNumber Is Nothing Then
                    strFullSql &= ",[AccountNumber]"
                    strSql &= ",@AccountNumber"
                    mDBCmd.Parameters.AddWithValue("@AccountNumber", objEmpRet.AccountNumber.GetValue.ToString())
                End If


                ' Each custom field value with an OwnerID is stored against this employee's ListID
                ' with source "Employee"; ParseCustomField uses its own connection and runs before
                ' the employee insert, so these rows stay even if that insert fails.
                If Not objEmpRet.DataExtRetList Is Nothing Then
                    For m = 0 To objEmpRet.DataExtRetList.Count - 1
                        Dim DataExtRet As IDataExtRet = objEmpRet.DataExtRetList.GetAt(m)
                        If Not DataExtRet.OwnerID Is Nothing Then
                            mQBCustom.ParseCustomField(DataExtRet, objEmpRet.ListID.GetValue.ToString, "Employee")
                        End If
                    Next m
                End If

                ' Example: Ann, B, Lee gives EmployeeFullName "Ann B Lee" and EmployeeFullNameL
                ' "Lee, Ann B"; with no middle name, "Ann Lee" and "Lee, Ann". Missing parts stay
                ' empty strings, so a record with only LastName Lee gives " Lee" and "Lee, ".
                Dim EmployeeFullName As String
                If lvMiddleName = "" Then
                    EmployeeFullName = lvFirstName
                Else
                    EmployeeFullName = lvFirstName & " " & lvMiddleName
                End If

                ' Both full-name columns are always written, even when no name part is present.
                strFullSql &= ",[EmployeeFullName]"
                strSql &= ",@EmployeeFullName"
                mDBCmd.Parameters.AddWithValue("@EmployeeFullName", EmployeeFullName & " " & lvLastName)
                strFullSql &= ",[EmployeeFullNameL]"
                strSql &= ",@EmployeeFullNameL"
                mDBCmd.Parameters.AddWithValue("@EmployeeFullNameL", lvLastName & ", " & EmployeeFullName)

                strCommand = strFullSql & strSql & ")"

                Try
                    mDBCmd.CommandText = strCommand

                    mDBCmd.ExecuteNonQuery()
                Catch ex As VistaDB.Diagnostic.VistaDBException
                    ' ErrorId 250 is shown as a duplicate employee and rethrown without the
                    ' VistaDB exception attached; other errors are logged with the full insert
                    ' text and wrapped with the error number.
                    If ex.ErrorId = 250 Then
                        MsgBox("Err in UpdateEmployeerRecords: Duplicate Employee detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your Employee mappings and then refresh again")
                        writeOutToLog(ex, False, "Duplicate UpdateEmployeerRecords detected.")
                        Throw New ApplicationException("Duplicate UpdateEmployeerRecords detected")
                    Else
                        writeOutToLog(ex, False, strCommand)
                        Throw New ApplicationException("Err in UpdateEmployeeRecord: SQL error # " & ex.ErrorId & " Message " & ex.LevelMessage, ex)
                    End If
                End Try
            Catch exAppl As ApplicationException
                ' VistaDB failures already converted above pass through unchanged; any other
                ' failure is logged and wrapped with the out-of-sync message.
                Throw
            Catch ex As Exception
                writeOutToLog(ex)
                Throw New ApplicationException("Err in UpdateEmployeeRecord: The update Employee program failed so the Employee List may be out of sync!" + vbCrLf + ex.Message & vbCrLf & ex.StackTrace, ex)
            Finally
                mDBConn.Close()
            End Try
        End If
    End Sub


End Class
