Imports QBFC13Lib
''' <summary>
''' Reads the host details of the open company file through the shared QBFunctions connection and
''' writes them to the log. Nothing is stored in the database.
''' </summary>
Public Class QBHost

#Region "Variable Declarations"
    Private mQBFunctions As QBFunctions
#End Region

#Region "Public Subroutines"

    ''' <summary>
    ''' Keeps a reference to the caller's QBFunctions, so the request uses that object's open
    ''' session and country setting.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions)
        mQBFunctions = lQBFunctions
    End Sub

    ''' <summary>
    ''' Sends one HostQuery request. Status 1 returns quietly, other non-OK codes throw, and a
    ''' HostQueryRs response is written to the log.
    ''' </summary>
    Public Sub getQBHostInfo()
        Dim requestMsgSet As IMsgSetRequest
        Dim responseMsgSet As IMsgSetResponse


        'Set up the IMsgSetRequest object
        requestMsgSet = mQBFunctions.SetRequestObject(True, 13, 0)

        'Add the request to the message set request object
        Dim oHostQuery As IHostQuery
        oHostQuery = requestMsgSet.AppendHostQueryRq

        'IncludeListMetaData - Set to true if you want to see the default list of fields.
        'The Default fields that are returned if IncludeListMetaData is true:
        '   String QBVersion = "/QBXML/QBXMLMsgsRs/HostQueryRs/DataExt"
        '    long MaxLength = "/QBXML/QBXMLMsgsRs/HostQueryRs/Meta//ExternalPropertyMaxLength"
        '    String Name = "/QBXML/QBXMLMsgsRs/HostQueryRs/Meta//ListObject/ExternalProperty"
        '    fullName Type = "/QBXML/QBXMLMsgsRs/HostQueryRs/Meta//ListObject/ExternalProperty"

        'The default data returned if IncludeListMetaData does NOT specify data:
        '    string xmlns:xsi = "xmlns:xsi"
        '    string xmlns:xsd = "xmlns:xsd"
        '    string MessageSetID = "/QBXML/QBXMLMsgsRs/HostQueryRs/xxIDxx"
        '    string MajorVersion = "/QBXML/QBXMLMsgsRs/HostQueryRs/QBXMLPLGroup/MajorVersion"
        '    string MinorVersion = "/QBXML/QBXMLMsgsRs/HostQueryRs/QBXMLPLGroup/MinorVersion"
        '    string Country = "/QBXML/QBXMLMsgsRs/HostQueryRs/Aggregate/Country"
        '    boolean IsAutomaticLogin = "/QBXML/QBXMLMsgsRs/HostQueryRs/Aggregate/IsAutomaticLogin"
        '    string QBFileMode = "/QBXML/QBXMLMsgsRs/HostQueryRs/Aggregate/QBFileMode"
        '    string xmlns = "xmlns"
        '    string statusCode = "statusCode" = '0'
        '    string statusCode = "statusSeverity" = 'Info'
        '    string statusCode = "statusMessage" 
        '    string xmlns = "xml:lang"
        oHostQuery.IncludeListMetaData.IncludeMaxCapacity.SetValue(True)

        responseMsgSet = mQBFunctions.QBConnection.DoRequests(requestMsgSet)

        'Get the response from the message set
        Dim qbResponse As IResponse = Nothing
        ' Both branches read qbResponse afterwards, so this call has to set it before returning.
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
                ' An empty result exits without logging anything, so the log then has no host
                ' section at all.
                Case 1 'No results
                    Exit Sub
                ' Status 0 on this branch neither logs nor throws, so the method simply ends.
                Case 0 'OK
                Case Else
                    ' The Replace turns a pair of double quotes in the message into "<empty>" so a
                    ' blank message is still visible in the text.
                    Throw New Exception("Err in getQBHostInfo: QuickBooks has returned the following important error:" & vbCrLf & vbCrLf & _
                                    "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
                                    "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                                    "StatusSeverity: " & statusSeverity)
            End Select
        Else
            Try
                ' Only a HostQueryRs response is parsed; any other response type is passed over
                ' without a message.
                Select Case qbResponse.Type.GetValue
                    Case ENResponseType.rtHostQueryRs
                        Dim oHostRet As IHostRet
                        oHostRet = qbResponse.Detail
                        ParseQBHostQueryRq(oHostRet)
                End Select
            Catch ex As Exception
                ' Logged here and then rethrown, so the caller decides whether the failure stops
                ' the run.
                writeOutToLog(ex)
                Throw
            End Try
        End If

    End Sub

#End Region

#Region "Private Subroutines"
    ''' <summary>
    ''' Every host field is optional in the response and is checked for Nothing before GetValue. A
    ''' missing host object writes a marker line instead of failing.
    ''' </summary>
    Private Sub ParseQBHostQueryRq(ByVal objQBHost As IHostRet)
        'Write the returned host properties to the log
        Try

            If Not (objQBHost Is Nothing) Then

                'Host properties
                '   string ProductName = "//ProductName"
                '   string MajorVersion = "//MajorVersion"
                '   string MinorVersion = "//MinorVersion"
                '   boolean IsAutomaticLogin = "//IsAutomaticLogin"
                '   string Country = "//Country"
                '   string QBFileMode = "//QBFileMode"

                writeOutToLog("####### QB HOST INFORMATION #######")
                If Not (objQBHost.ProductName Is Nothing) Then writeOutToLog("Product Name    : " & objQBHost.ProductName.GetValue.ToString)
                If Not (objQBHost.MajorVersion Is Nothing) Then writeOutToLog("Major Version   : " & objQBHost.MajorVersion.GetValue.ToString)
                If Not (objQBHost.MinorVersion Is Nothing) Then writeOutToLog("Minor Version   : " & objQBHost.MinorVersion.GetValue.ToString)
                If Not (objQBHost.IsAutomaticLogin Is Nothing) Then writeOutToLog("IsAutomaticLogin: " & objQBHost.IsAutomaticLogin.GetValue.ToString)
                If Not (objQBHost.Country Is Nothing) Then writeOutToLog("Country         : " & objQBHost.Country.GetValue.ToString)
                If Not (objQBHost.QBFileMode Is Nothing) Then writeOutToLog("QB File Mode    : " & objQBHost.QBFileMode.GetValue.ToString)
                writeOutToLog("###################################")
            Else
                writeOutToLog("**** NO QB HOST INFORMATION FOUND ****")
            End If

        Catch ex As ApplicationException
            ' ApplicationException goes to the log with the extra flag and skips the application
            ' event log. All other exceptions are written to both logs. Both kinds are rethrown.
            writeOutToLog(ex, True)
            Throw

        Catch ex As Exception
            writeOutToLog(ex)

            My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)

            Throw
        End Try
    End Sub
#End Region


End Class
