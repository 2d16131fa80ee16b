' Gives the open QuickBooks company file an identity, a GUID kept in a custom string data
' extension on the company record, and records that file's settings in the tblFilesInUse table.
' isQuickBooksSessionRunning starts the chain when no session has begun: InitializeQuickBooks
' checks that QuickBooks is running and then calls OpenQB_and_SetProperties. That method reads the
' company details, settles the file GUID, then reads the preferences and upserts the database row.
' To settle the GUID it reuses the ID of a duplicate, writes a new one, or first defines the
' extension. All QuickBooks traffic goes through the shared mQBFunctions connection, one message
' set per request, and the class fields keep the results for callers.
Imports QBFC13Lib
Imports ObraLio.QBFunctions

Public Class QBFileManagement
    Implements IDisposable

    Private disposedValue As Boolean
    ''' <summary>
    ''' Public so that other objects, such as the QBHost built in isQuickBooksSessionRunning, can
    ''' work over the same QuickBooks connection and session.
    ''' </summary>
    Public mQBFunctions As New QBFunctions
    ''' <summary>
    ''' Owner ID of the data extension. The definition, value, modify and query requests all use it,
    ''' so changing it would hide the IDs already stored in existing company files.
    ''' </summary>
    Private ApplicationGUID As String = "{D9AB97FB-BCE3-4293-B7B9-003E36C989A6}"
    ''' <summary>
    ''' Name of the data extension that holds the file ID. DataExtensionDefinitionExists compares
    ''' against the literal "fileID" instead of this field, so both must stay equal.
    ''' </summary>
    Private MyDataExtensionFieldName As String = "fileID"
    ''' <summary>
    ''' Stays empty until InspectCompanyObject finds a matching data extension, or until
    ''' OpenQB_and_SetProperties or AddCustomfileIdFieldonCompanyRecord assigns a new ID.
    ''' </summary>
    Private mCompanyFileGUID As String = ""
    Private mCompanyName As String = "not set"
    ''' <summary>
    ''' Starts as True. InspectCompanyObject sets it to False when the company record carries no
    ''' IsSampleCompany flag.
    ''' </summary>
    Private mIsSample As Boolean = True
    Private mCompanyEin As String = ""

    ''' <summary>
    ''' These preference fields keep their defaults, or the placeholder "not set", until
    ''' WalkPreferencesQueryRs fills them from the QuickBooks preferences response.
    ''' </summary>
    Public IsUsingAuditTrail As Boolean = False
    Public IsRequiringAccounts As Boolean = False
    Public IsUsingClassTracking As Boolean = False
    Public IsUsingAccountNumbers As Boolean = False
    Public ReportBasis As String = "not set"
    Public Reporttype As String = "not set"
    Public strClosingdate As String = "not set"


    ''' <summary>
    ''' Only records that the object has been disposed. No member is released here, and calling it a
    ''' second time only sets the flag again.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Suppressing finalization is harmless here because the class declares no finalizer.
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

    ''' <summary>
    ''' The four properties below return the backing fields typed as Object. Callers such as
    ''' upSertTblFilesInUse receive the boxed String or Boolean.
    ''' </summary>
    Public ReadOnly Property CompanyName As Object
        Get
            Return mCompanyName
        End Get
    End Property

    Public ReadOnly Property isSampleFile As Object
        Get
            Return mIsSample
        End Get
    End Property

    Public ReadOnly Property CompanyEIN As Object
        Get
            Return mCompanyEin
        End Get
    End Property

    Public ReadOnly Property GuidForCompanyFile As Object
        Get
            Return mCompanyFileGUID
        End Get
    End Property


    ''' <summary>
    ''' Looks in tblFilesInUse for rows with the current company name. If there is at least one, it
    ''' shows frmNewFileGUID with the current GUID filled in and takes whatever ID the user leaves
    ''' in the box. With no matching row it returns an empty string, and the caller then treats the
    ''' file as new.
    ''' </summary>
    Public Function CheckforDups() As String
        Dim strSQL As String = ""
        Dim ReturnValue As String = ""
        Try
            If IsTesting = True Then
                writeOutToLog("Entering CheckForDups")
            End If

            ' The company name passes through ic before it is put into the quoted SQL literal. The
            ' name must already have been read by InspectCompanyObject, or the query searches for
            ' the placeholder "not set".
            strSQL = "Select * from tblFilesInUse where CompanyName = '" & ic(mCompanyName) & "'"

            Dim dt As DataTable = getDatabaseRecords(strSQL, My.Settings.dsInformationWarehouse)

            If dt.Rows.Count > 0 Then
                Dim frmResults As New frmNewFileGUID(ic(mCompanyName))
                frmResults.IDassigned.Text = mCompanyFileGUID
                frmResults.ShowDialog()
                ' The dialog's text box becomes the file GUID, even when the user left it
                ' unchanged or cleared it.
                mCompanyFileGUID = frmResults.IDassigned.Text
                ReturnValue = mCompanyFileGUID
                frmResults.Dispose()
            End If

            Return ReturnValue
        Catch ex As Exception
            ' Logs the SQL text that was tried and then rethrows, so OpenQB_and_SetProperties
            ' stops before any GUID is written.
            Call writeOutToLog(ex, True, "Error in CheckforDups: " & strSQL)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The order of steps matters. The company query must fill the name and any stored GUID before
    ''' CheckforDups can search by name. The GUID must be settled before ReadQBPreferences, because
    ''' the upsert there keys on GuidForCompanyFile. Any exception is logged and rethrown to
    ''' InitializeQuickBooks.
    ''' </summary>
    Sub OpenQB_and_SetProperties()
        If IsTesting = True Then
            writeOutToLog("Starting SetFileLicenseGuid")
        End If

        Dim gd As String

        Try
            Call Get_info_from_QuickBooks_CompanyQuery()
            ' A file without an ID takes one of two paths. If the extension is already defined,
            ' only the value is written: the ID from the duplicate check, or else a fresh GUID.
            ' Otherwise the definition and the value are created together.
            If mCompanyFileGUID = "" Or Trim(mCompanyFileGUID) = "00000000000000000000000000000" Then
                gd = CheckforDups()
                If DataExtensionDefinitionExists() Then
                    If gd = "" Then gd = System.Guid.NewGuid.ToString
                    mCompanyFileGUID = gd
                    UpdateGuidInQuickBooksFile(mCompanyFileGUID)
                Else
                    ' An empty gd is passed on as-is. AddCustomfileIdFieldonCompanyRecord then
                    ' creates a new GUID itself and stores it in mCompanyFileGUID.
                    AddCustomfileIdFieldonCompanyRecord(gd)

                End If
            Else
                mCompanyFileGUID = GuidForCompanyFile
                mCompanyName = CompanyName
            End If
            ' Runs on both paths. ReadQBPreferences logs its own failures without rethrowing, so
            ' an error here does not reach the caller.
            ReadQBPreferences()
        Catch ex As Exception
            Call writeOutToLog(ex, False, "Error in OpenQB_and_SetProperties - Unable to open QuickBooks file and get properties.")
            Throw
        End Try
        If IsTesting = True Then
            writeOutToLog("Ending VerifyQBisUnique")
        End If

    End Sub


    'This subroutene enables the app specific feild in quickbooks by creating a GUID. 
    Private Sub AddCustomfileIdFieldonCompanyRecord(Optional strGuid As String = "")
        ' Uses two requests. First it defines a string extension of at most 255 characters on the
        ' company object under ApplicationGUID, then it sets that extension's value to strGuid, or
        ' to a new GUID when strGuid is empty. If the definition step fails, the value is never
        ' sent.
        Try
            If IsTesting = True Then
                writeOutToLog("Starting BuildDataExtDefAddRq")
            End If

            Dim QBRequestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)
            Dim DataExtDefAdd As IDataExtDefAdd = QBRequestMsgSet.AppendDataExtDefAddRq
            ' Populate the Request Data
            DataExtDefAdd.OwnerID.SetValue(ApplicationGUID)
            ' Assigning the definition to atoCompany is what lets odetCompany on the value request
            ' below attach the value to the company record.
            DataExtDefAdd.AssignToObjectList.Add(ENAssignToObject.atoCompany)
            DataExtDefAdd.DataExtName.SetValue(MyDataExtensionFieldName)
            DataExtDefAdd.DataExtType.SetValue(ENDataExtType.detSTR255TYPE)

            ' The definition is sent in a message set of its own before the value, because
            ' CheckQBResponseForErrors accepts exactly one response per set.
            Dim response As IResponse = Nothing
            ' CheckQBResponseForErrors fills response by reference. On a False result the message
            ' is built from that response's status code and text.
            If CheckQBResponseForErrors(mQBFunctions.QBConnection.DoRequests(QBRequestMsgSet), mQBFunctions.MyQuickBooksCountry, response) = False Then
                Throw New System.Exception("Err in BuildDataExtDefAddRq: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & response.StatusCode & vbCrLf & vbCrLf & "StatusMessage: " & response.StatusMessage)
            End If
            ' A new message set is built for the value request, so the definition request is not
            ' sent a second time.
            QBRequestMsgSet = mQBFunctions.SetRequestObject(True, 13, 0)

            Dim DataExtAdd As IDataExtAdd = QBRequestMsgSet.AppendDataExtAddRq()
            'Populate the Request Data
            DataExtAdd.OwnerID.SetValue(ApplicationGUID)
            DataExtAdd.DataExtName.SetValue(MyDataExtensionFieldName)
            DataExtAdd.ORListTxnWithMacro.OtherDataExtType.SetValue(ENOtherDataExtType.odetCompany)

            Dim gd As String

            If strGuid = "" Then
                gd = System.Guid.NewGuid.ToString
            Else
                gd = strGuid
            End If

            DataExtAdd.DataExtValue.SetValue(gd)
            ' Do the Request
            Dim QBResponseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(QBRequestMsgSet)
            'process results 
            response = Nothing
            Dim Validate As Boolean = CheckQBResponseForErrors(QBResponseMsgSet, mQBFunctions.MyQuickBooksCountry, response)
            If Validate = False Then
                Dim responseStatusCode As Integer = response.StatusCode
                Dim responseStatusMessage As String = response.StatusMessage
                Dim responseStatusSeverity As String = response.StatusSeverity
                ' A False result combined with status code 0 is treated as success, and execution
                ' carries on to store the ID.
                If responseStatusCode <> 0 Then
                    Throw New System.Exception("Err in BuildDataExtDefAddRq: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & responseStatusCode & vbCrLf & vbCrLf & "StatusMessage: " & responseStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & responseStatusSeverity)
                Else
                    ' we have a successful return from QuickBooks
                    'do nothing other than keep wroking, if we have not thrown an error there are no problems
                End If
            End If

            ' The ID is kept only when DoRequests returned without a thrown status error; a
            ' failure is logged below and rethrown, so mCompanyFileGUID keeps its earlier
            ' value and the caller does not carry on.
            mCompanyFileGUID = gd
        Catch ex As Exception
            Call writeOutToLog(ex, False, "Unable to create Data extention definition in BuildDataExtDefAddRq")
            Throw
        End Try

        If IsTesting = True Then
            writeOutToLog("Ending BuildDataExtDefAddRq")
        End If

    End Sub


    'This subroutine verifies that the data extension definition needed for the application exists... 
    Private Function DataExtensionDefinitionExists() As Boolean
        ' Asks for every data extension definition owned by ApplicationGUID. Status 0 with the
        ' expected response type means it inspects the definitions; status 1 (no records) gives
        ' False; any other code throws. Exceptions already of type ApplicationException are logged
        ' and rethrown unchanged, while any other exception is logged and wrapped in a new
        ' ApplicationException with its message.
        Try
            Dim QBRequestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            Dim DataExtDefQuery As IDataExtDefQuery = QBRequestMsgSet.AppendDataExtDefQueryRq
            DataExtDefQuery.ORDataExtDefQuery.OwnerIDList.Add(ApplicationGUID)

            Dim QBResponseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(QBRequestMsgSet)
            Dim response As IResponse = Nothing
            Dim Validate As Boolean = CheckQBResponseForErrors(QBResponseMsgSet, mQBFunctions.MyQuickBooksCountry, response)

            ' response is read here without checking Validate, so the status code decides the
            ' outcome by itself.
            Dim responseStatusCode As Integer = response.StatusCode
            Dim responseStatusMessage As String = response.StatusMessage
            Dim responseStatusSeverity As String = response.StatusSeverity
            Select Case responseStatusCode
                Case 0
                    If response.Type.GetValue <> 1127 Then
                        Throw New ApplicationException("Err in DataExtensionDefinitionExists: QuickBooks has returned a result set we did not expect while looking for a custom data extension:")
                    Else
                        'We have a successful return from QuickBooks
                        'Walk through data extension definitions 
                        Dim detail As IDataExtDefRetList = response.Detail
                        ' If the list is empty the loop body never runs. Control then reaches End
                        ' Function with no Return, and the function yields False, the Boolean
                        ' default. Otherwise the first pass always returns.
                        For i As Integer = 0 To detail.Count - 1
                            ' Items are returned in the reverse order that they
                            ' were created in QB; this is to make sure we get 
                            ' the most recently created item (the oldest could
                            ' have been deleted and recreated without us being
                            ' aware of it). If that is not what you want (because
                            ' for example you delete data extensions and want to
                            ' keep using the original ones) then change the value
                            ' 0 to i here; that will get you the oldest defined 
                            ' data extension that is visible (see below) to the
                            ' company file.
                            Dim defRet As IDataExtDefRet = detail.GetAt(0)
                            ' Both the owner and the name must match. A definition under this
                            ' owner with a different name gives False, and the caller then adds a
                            ' new definition.
                            If defRet.OwnerID.GetValue = ApplicationGUID And defRet.DataExtName.GetValue() = "fileID" Then
                                Return True
                            Else
                                Return False
                            End If
                        Next
                    End If
                Case 1 ' No records found
                    Return False
                Case Else
                    ' No need to validate for unexpected response; it has 
                    ' been done before this function was called
                    Throw New Exception("Err in DataExtensionDefinitionExists: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & responseStatusCode & vbCrLf & vbCrLf & "StatusMessage: " & responseStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & responseStatusSeverity)
            End Select

        Catch ex_info As ApplicationException
            writeOutToLog(ex_info)
            Throw
        Catch ex As Exception
            Call writeOutToLog(ex, False, "Encountered an error while looking for a custom data extension")
            Throw New ApplicationException("Err in DataExtensionDefinitionExists: Encountered an error while looking for a custom data extension:" & vbCrLf & ex.Message.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Requests the company record and includes ApplicationGUID in the owner list, so the response
    ''' also carries this application's data extensions. The record then goes to
    ''' InspectCompanyObject. A non-zero status is thrown as an ApplicationException, logged here
    ''' and rethrown.
    ''' </summary>
    Private Sub Get_info_from_QuickBooks_CompanyQuery()

        Try
            ' set up the request
            Dim QBRequestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            Dim CompanyQuery As ICompanyQuery = QBRequestMsgSet.AppendCompanyQueryRq
            CompanyQuery.OwnerIDList.Add(ApplicationGUID)

            ' send the request
            Dim QBResponseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(QBRequestMsgSet)

            ' get the response
            Dim response As IResponse = Nothing
            Dim Validate As Boolean = CheckQBResponseForErrors(QBResponseMsgSet, mQBFunctions.MyQuickBooksCountry, response)
            If Validate = False Then
                Dim responseStatusCode As Integer = response.StatusCode
                Dim responseStatusMessage As String = response.StatusMessage
                Dim responseStatusSeverity As String = response.StatusSeverity
                If responseStatusCode <> 0 Then
                    Throw New ApplicationException("Err in Get_info_from_QuickBooks_CompanyQuery: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & responseStatusCode & vbCrLf & vbCrLf & "StatusMessage: " & responseStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & responseStatusSeverity)
                Else
                    ' we have a successful return from QuickBooks
                    ' now, start assessing the response body and interpreting it...
                End If
            End If

            ' Only a company query response is inspected. Any other response type leaves the
            ' company fields as they were.
            If response.Type.GetValue = ENResponseType.rtCompanyQueryRs Then
                Dim detail As ICompanyRet = response.Detail
                InspectCompanyObject(detail)
            End If

        Catch ex As Exception
            Call writeOutToLog(ex)
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Copies the company name, the sample flag and the EIN into the fields. Each missing value
    ''' gets a placeholder text, or False for the sample flag. It then scans every returned data
    ''' extension, and the last one that matches both the owner and the field name sets
    ''' mCompanyFileGUID. Failures are logged and wrapped in an ApplicationException that keeps the
    ''' original as its inner exception.
    ''' </summary>
    Private Sub InspectCompanyObject(ByVal objCompanyObject As QBFC13Lib.ICompanyRet)

        If objCompanyObject Is Nothing Then
            Throw New ApplicationException("Company data is not available! (walkcompanyret:empty object)")
        End If
        Try
            If objCompanyObject.CompanyName Is Nothing Then
                mCompanyName = "n/a - Update Company Name in QuickBooks file"
            Else
                mCompanyName = objCompanyObject.CompanyName.GetValue
            End If

            If objCompanyObject.IsSampleCompany Is Nothing Then
                ' A missing flag counts as a real company file, which replaces the field's initial
                ' default of True.
                mIsSample = False
            Else
                mIsSample = objCompanyObject.IsSampleCompany.GetValue
            End If

            If objCompanyObject.EIN Is Nothing Then
                mCompanyEin = "No EIN Found"
            Else
                mCompanyEin = objCompanyObject.EIN.GetValue
            End If

            If Not objCompanyObject.DataExtRetList Is Nothing Then
                Dim Getnext As Integer = 0
                ' The list is checked again on every pass, and the index runs from 0 to Count - 1.
                ' For example, three extensions are read at indexes 0, 1 and 2.
                Do While (Not objCompanyObject.DataExtRetList Is Nothing) AndAlso _
                      (Getnext <= objCompanyObject.DataExtRetList.Count - 1)
                    Dim datExtRet As IDataExtRet = objCompanyObject.DataExtRetList.GetAt(Getnext)
                    ' Extensions without an owner ID are skipped before GetValue is called.
                    If Not datExtRet.OwnerID Is Nothing Then
                        Dim ownerId As String = datExtRet.OwnerID.GetValue()
                        If ApplicationGUID = ownerId AndAlso datExtRet.DataExtName.GetValue() = MyDataExtensionFieldName Then
                            mCompanyFileGUID = datExtRet.DataExtValue.GetValue()
                        End If
                    End If

                    Getnext += 1
                Loop
            End If

        Catch ex As Exception
            Call writeOutToLog(ex, False, "Error extracting the unique identifier from QuickBooks")
            Throw New ApplicationException("Err in InspectCompanyObject: Error extracting the unique identifier from QuickBooks.", ex)
        End Try
    End Sub


    'this subroutine puts the new GUID in quickbooks. 
    Public Sub UpdateGuidInQuickBooksFile(strNewGuid As String)
        ' Overwrites the value of the existing extension on the company record, which is
        ' identified by owner ID and name. The definition must already exist, which
        ' OpenQB_and_SetProperties makes sure of by calling DataExtensionDefinitionExists first. A
        ' non-zero status is thrown, logged and rethrown.
        Try
            Dim QBRequestMsgSet As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            'Populate the request 
            Dim DataExtModRq As IDataExtMod = QBRequestMsgSet.AppendDataExtModRq
            ' DataExtModRq generates an updated data extension
            ' for a specific OwnerID and DataExtName
            DataExtModRq.OwnerID.SetValue(ApplicationGUID)
            DataExtModRq.DataExtName.SetValue(MyDataExtensionFieldName)
            ' set company
            DataExtModRq.ORListTxn.OtherDataExtType.SetValue(ENOtherDataExtType.odetCompany)
            ' new value to overwrite 

            Dim gd As String
            gd = strNewGuid

            DataExtModRq.DataExtValue.SetValue(gd) 'as the datadictionary this is a value to a given field not a field name

            ' Do the request
            Dim QBResponseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(QBRequestMsgSet)

            Dim response As IResponse = Nothing
            Dim Validate As Boolean = CheckQBResponseForErrors(QBResponseMsgSet, mQBFunctions.MyQuickBooksCountry, response)
            If Validate = False Then
                Dim responseStatusCode As Integer = response.StatusCode
                Dim responseStatusMessage As String = response.StatusMessage
                Dim responseStatusSeverity As String = response.StatusSeverity

                If responseStatusCode <> 0 Then
                    Throw New System.Exception("Err in UpdateGuidInQuickBooksFile: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & "StatusCode: " & responseStatusCode & vbCrLf & vbCrLf & "StatusMessage: " & responseStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & "StatusSeverity: " & responseStatusSeverity)
                Else
                    ' we have a successful message return; there is no response body...
                End If
            End If

        Catch ex As Exception
            Call writeOutToLog(ex, True, "Error in UpdateGuidInQuickBooksFile: ")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' get data saved in quickbooks about the company file... 
    ''' also make sure that the Records are in the Database... 
    ''' </summary>
    Private Sub ReadQBPreferences()

        ' Sends one preferences query and hands the response to WalkPreferencesQueryRs. Any
        ' exception is logged, a second time when testing, and is not rethrown. The caller
        ' therefore carries on even when the preferences or the database upsert failed.
        Try
            If IsTesting = True Then writeOutToLog("Start ReadQBPreferences... ")
            If IsTesting = True Then writeOutToLog("lqbfunctions.SetRequestObject ")
            Dim QBrequestMsgset As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            If IsTesting = True Then writeOutToLog("AppendPreferencesQueryRq ")
            QBrequestMsgset.AppendPreferencesQueryRq()

            'now send the Request  to QB 
            If IsTesting = True Then writeOutToLog("DoRequests... ")
            Dim responseMsgSet As IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(QBrequestMsgset)

            If IsTesting = True Then writeOutToLog("WalkPreferencesQueryRs... ")
            WalkPreferencesQueryRs(responseMsgSet)
            If IsTesting = True Then writeOutToLog("End ReadQBPreferences... ")


        Catch ex As Exception
            Call writeOutToLog(ex, True, "Error in ReadQBPreferences...")
            If IsTesting = True Then
                Call writeOutToLog(ex, False, "ReadQBPreferences")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' get data saved in quickbooks about the company file... 
    ''' also make sure that the Records are in the Database... 
    ''' </summary>
    ''' <param name="responseMsgSet"></param>
    Private Sub WalkPreferencesQueryRs(ByVal responseMsgSet As IMsgSetResponse)
        'get back the current pref from QB
        If IsTesting = True Then writeOutToLog("Start WalkPrefeerences... ")

        ' Defaults to "USD" when the preferences have no home currency reference, and that value
        ' is what gets stored.
        Dim strHomeCurrency As String = "USD"
        Dim responseList As IResponseList = responseMsgSet.ResponseList

        ' Only the first response is read, because ReadQBPreferences sends one request per message
        ' set.
        Try
            ' if we sent only one request,There is no need to bother with RequestID,

            If responseList Is Nothing Then
                Throw New ApplicationException("No response from QuickBooks when asking for Preferences")
            End If

            'get the response from QBResponseMsgSet
            Dim response As IResponse = responseList.GetAt(0)
            ' Any non-negative status goes on to the checks on the detail and the response type. A
            ' negative status is logged and thrown with QuickBooks' status message.
            If response.StatusCode >= 0 Then
                If response.Detail Is Nothing Then
                    Throw New ApplicationException("Unexpected Response type returned from QuickBooks")
                End If

                'Verify  we get a response of the right type 
                If response.Type.GetValue <> ENResponseType.rtPreferencesQueryRs Then
                    Throw New ApplicationException("Unexpected Response type returned from QuickBooks Type:  " & response.Type.GetAsString)
                End If

                Dim preferencesRet As IPreferencesRet = response.Detail

                ' These four accounting flags are read with GetValue without a null check, so a
                ' missing element raises an exception and lands in the Catch block.
                IsUsingAccountNumbers = preferencesRet.AccountingPreferences.IsUsingAccountNumbers.GetValue
                IsRequiringAccounts = preferencesRet.AccountingPreferences.IsRequiringAccounts.GetValue
                IsUsingClassTracking = preferencesRet.AccountingPreferences.IsUsingClassTracking.GetValue
                IsUsingAuditTrail = preferencesRet.AccountingPreferences.IsUsingAuditTrail.GetValue
                If Not preferencesRet.MultiCurrencyPreferences.HomeCurrencyRef Is Nothing Then
                    strHomeCurrency = preferencesRet.MultiCurrencyPreferences.HomeCurrencyRef.FullName.GetValue.ToString
                End If

                ' Reporttype is always cleared to an empty string here; no value from QuickBooks
                ' is read into it.
                Reporttype = ""
                Dim enReportBasis As QBFC13Lib.ENReportBasis
                enReportBasis = preferencesRet.ReportsPreferences.SummaryReportBasis.GetValue
                ' Mid is 1-based, so starting at position 3 drops the first two characters of the
                ' enum member name. For example, rbCash becomes Cash. The length of 30 only caps
                ' the rest of the name.
                ReportBasis = Mid(enReportBasis.ToString, 3, 30)

                If Not preferencesRet.AccountingPreferences.ClosingDate Is Nothing Then
                    strClosingdate = preferencesRet.AccountingPreferences.ClosingDate.GetValue.ToString
                    ' The closing date goes to text, back to a date, and then to the current
                    ' culture's short date format. With no closing date set, an empty string is
                    ' stored.
                    strClosingdate = Format(CDate(strClosingdate), "short date")
                Else
                    strClosingdate = ""
                End If

                ' Saves the file's settings under its GUID. This is why the GUID must be settled
                ' before preferences are read.
                Call upSertTblFilesInUse(GuidForCompanyFile, CompanyName, strClosingdate, IsUsingAccountNumbers,
                                         IsRequiringAccounts, IsUsingClassTracking, IsUsingAuditTrail,
                                         ReportBasis, Reporttype, CompanyEIN, mQBFunctions.MyQuickBooksCountry,
                                         strHomeCurrency, mIsSample)

            Else
                writeOutToLog("error in WalkPreferencesQueryRs")
                Throw New ApplicationException("Unexpected response returned from QuickBooks when trying to get preferences " & vbCrLf & response.StatusMessage)
            End If

            If IsTesting = True Then writeOutToLog("End WalkPrefeerences... ")
        Catch ex As Exception

            ' Every failure shows the same message box. It then throws a new ApplicationException
            ' with no message, which ReadQBPreferences catches and logs.
            MsgBox("Unable to Get Response from QuickBooks.", vbInformation, Application.ProductName)
            Call writeOutToLog(ex, False, "Errorin WalkPreferencesQueryRs")

            Throw New ApplicationException
        Finally
            ' Runs on success and on failure, so the wait cursor set elsewhere is always reset.
            Cursor.Current = Cursors.Default

        End Try

    End Sub


    'This function Makes sure that Quickbooks is open and communicating through PCQB
    'otherwise it ends the cycle... basically the program will not run.
    Public Function isQuickBooksSessionRunning() As Boolean

        ' An existing session returns True right away, without another initialization. Otherwise
        ' InitializeQuickBooks must succeed before the host information is read through the shared
        ' mQBFunctions. Any exception is logged and gives False, never a throw.
        Try

            If Not mQBFunctions.IsQuickBooksSessionBegun AndAlso Not mQBFunctions.IsQuickBooksSessionBegun Then

                ' A False result here is logged with the current time, and the host query is
                ' skipped.
                If Not InitializeQuickBooks() Then
                    writeOutToLog("*** QB NOT RUNNING *** " & Now())
                    Return False
                End If
                Dim qbHost As New QBHost(mQBFunctions)
                qbHost.getQBHostInfo()

            End If

            Return True

        Catch ex As Exception

            writeOutToLog(ex, True, "Error while Running isQuickBooksRunning ")

            Return False

        End Try

    End Function


    ''' <summary>
    ''' Declared without a return type, so it returns Object holding a Boolean. If QuickBooks is not
    ''' running it returns False. Otherwise it runs the whole company and preference setup and
    ''' returns False only when that setup throws.
    ''' </summary>
    Private Function InitializeQuickBooks()
        writeOutToLog("Verify QB is Running")
        Dim ReturnValue As Boolean = True

        'verify QB is running
        If Not isQBRunning() Then
            writeOutToLog("Verified: NOT Running")
            Return False
        Else
            writeOutToLog("Verified: QB is Running")
            Try
                OpenQB_and_SetProperties()
            Catch ex As Exception
                ReturnValue = False
                ' Before the failure is logged, a help form is shown with the topic key
                ' "pcInitializeQB". Its dialog blocks until the user closes it.
                Dim frm As New frmHelp
                frm.SetHelpfield("pcInitializeQB")
                frm.ShowDialog()
                frm.Dispose()

                writeOutToLog(ex, False, "Envir: Sorry unable to get the Quickbooks preferences." & ex.Message)
            End Try

            Return ReturnValue
        End If

    End Function

End Class
