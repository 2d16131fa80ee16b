Option Strict On
Option Explicit On

Imports QBFC13Lib
Public Class QBFunctions
    Implements IDisposable

    Private disposedValue As Boolean ' To detect redundant calls

    'Indicates whether the connection is open
    Private mQuickBooksConnectionOpen As Boolean

    'Indicates whether the connection session has begun
    Private mQuickBooksSessionBegun As Boolean

    ' IMPORTANT: DO NOT MODIFY
    ' Place all QBFC code between
    ' lines marked as QBFC CODE BEGIN and QBFC CODE END.
    '
    ' <QBFC CODE BEGIN>
    ' Always define QBConnection as a private variable. DO NOT define QBConnection
    ' as a local variable in any of your subroutines.
    ' This object is accessible via the public QBConnection property.

    'QBConnection holds the singleton QuickBooks request processor object
    Private mQBConnection As QBSessionManager

    ''' <summary>
    ''' Used as the default major version in SetRequestObject.
    ''' </summary>
    Public Const PRIMARYQBMAJORVERSION As Short = 13  ' Change this to the primary major version supported by
    '  this program Current version supported is 13
    Public Const PRIMARYQBMINORVERSION As Short = 0
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only close the session and connection if they are open
                If mQuickBooksSessionBegun Then
                    QBConnection.EndSession()
                End If
                If mQuickBooksConnectionOpen Then
                    mQBConnection.CloseConnection()
                End If
            End If

            ' The reference is dropped even when called with disposing False, and the session is
            ' not ended in that case.
            mQBConnection = Nothing
        End If
        ' Set unconditionally so that repeated Dispose calls do nothing.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Sub New()
        If GlobalVars.IsTesting Then writeOutToLog("QBFunction.New... ")
    End Sub


    ' <summary>
    ' Property to hold mQBConnection
    ' </summary>
    Public ReadOnly Property QBConnection() As QBSessionManager
        Get

            ' Only create a new connection if it does not exist.

            If Not mQuickBooksSessionBegun Then
                'Initialize QB parameters and create QB connection objects.
                InitializeQuickBooks(Application.ProductName, Application.ProductName)

                'Check to see if the session is now connected to QuickBooks.
                If Not mQuickBooksSessionBegun Then
                    ' InitializeQuickBooks swallows its own errors, so the session flag is the
                    ' only sign that opening failed.
                    Throw New System.Exception("Unable to establish a connection to QuickBooks!")
                Else
                    If GlobalVars.IsTesting Then writeOutToLog("QBConnection Made... ")
                End If
            End If
            ' Return the singleton request processor object.
            QBConnection = mQBConnection

        End Get

    End Property

    ' <summary>
    ' Property to track Session State (Begun/End)
    ' </summary>
    Public Property IsQuickBooksSessionBegun() As Boolean
        Get
            ' The setter changes only the flag and never opens or closes the connection itself.
            IsQuickBooksSessionBegun = mQuickBooksSessionBegun
        End Get
        Set(ByVal Value As Boolean)
            mQuickBooksSessionBegun = Value
        End Set
    End Property

    Public Sub EndQuickBooksSessionBegun()
        ' Only clears the flag without ending anything; the next read of QBConnection opens a new
        ' connection and begins a new session.
        mQuickBooksSessionBegun = False
    End Sub
    ' <summary>
    ' We do not need to modify the Initialize Process
    ' </summary>
    Private Sub InitializeQuickBooks(ByVal strApplicationName As String, ByVal strApplicationID As String)
        Try
            If GlobalVars.IsTesting Then writeOutToLog("Starting InitializeQuickBooks... ")
            OpenAndBeginQB(strApplicationName, strApplicationID)
        Catch ex As Exception
            writeOutToLog(ex, False, "Error linking to Quickbooks Company File. Application will shut down")
            ' Because the flag is True here, QBConnection returns the existing manager instead of
            ' starting InitializeQuickBooks again.
            If mQuickBooksSessionBegun Then
                QBConnection.EndSession()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' An empty string means the edition has not been determined yet. SetQuickBooksCountry returns
    ''' "CA" or "US" or throws, so a failed lookup leaves this empty and the next read retries.
    ''' </summary>
    Dim m_QuickBooksCountry As String = ""
    Public ReadOnly Property MyQuickBooksCountry As String
        Get
            If m_QuickBooksCountry = "" Then
                m_QuickBooksCountry = SetQuickBooksCountry()
            End If
            Return m_QuickBooksCountry
        End Get

    End Property

    ' <summary>
    ' No change is required to this code
    ' Opens connection and begins session
    ' </summary>
    Private Sub OpenAndBeginQB(ByVal strApplicationName As String, ByVal strApplicationID As String)
        Try
            ' Both flags are reset before the new manager is made, so after a failure they show
            ' only the steps that completed.
            mQuickBooksSessionBegun = False
            If mQuickBooksConnectionOpen AndAlso mQBConnection IsNot Nothing Then
                mQuickBooksConnectionOpen = False
                mQBConnection.CloseConnection()
            End If
            mQuickBooksConnectionOpen = False
            'Create the session manager object
            mQBConnection = New QBSessionManager
            If GlobalVars.IsTesting Then writeOutToLog("OpenAndBeginQB: Start OpenConnection... ")
            ' The application ID comes first and the name second; both receive
            ' Application.ProductName.
            mQBConnection.OpenConnection(strApplicationID, strApplicationName)
            If GlobalVars.IsTesting Then writeOutToLog("OpenAndBeginQB: End OpenConnection... ")
            ' Set as soon as OpenConnection succeeds so that Dispose still closes the connection
            ' if BeginSession fails.
            mQuickBooksConnectionOpen = True
            'Begin QuickBooks session
            mQBConnection.BeginSession("", ENOpenMode.omDontCare)
            mQuickBooksSessionBegun = True
        Catch ex As Exception
            ' Failures are logged, not rethrown; the callers learn of them only through
            ' mQuickBooksSessionBegun staying False.
            writeOutToLog(ex, False, "Unable to communicate with your QuickBooks file")
        End Try

    End Sub
    ''' <summary>
    ''' Opens a connection but begins no session, leaving mQuickBooksSessionBegun False.
    ''' </summary>
    Private Sub OpenQBForSubscription(ByVal strApplicationName As String, ByVal strApplicationID As String)
        mQuickBooksSessionBegun = False
        mQuickBooksConnectionOpen = False
        'Create the session manager object
        mQBConnection = New QBSessionManager
        mQBConnection.OpenConnection(strApplicationID, strApplicationName)
        mQuickBooksConnectionOpen = True
    End Sub
    '$$ <summary>
    '$$    Ends the session and closes the connection.
    '$$ </summary>
    Public Sub CloseQBConnection()


        Try
            If mQBConnection IsNot Nothing Then

                'End the QuickBooks session
                If mQuickBooksSessionBegun Then mQBConnection.EndSession()
                mQuickBooksSessionBegun = False
                IsQuickBooksSessionBegun = False
                If mQuickBooksConnectionOpen Then mQBConnection.CloseConnection()
                mQuickBooksConnectionOpen = False

            End If
        Catch ex As Exception
            ' Only the second argument to writeOutToLog depends on GlobalVars.isAppClosing.
            If GlobalVars.isAppClosing Then
                writeOutToLog(ex, False, "Unable to close connection to your QuickBooks file")
            Else
                writeOutToLog(ex, True, "Unable to close connection to your QuickBooks file")
            End If
        End Try

    End Sub
    '$$ <summary>
    '$$    This code allows us to generate a request set at the library level
    '$$        instead of throughout the library
    '$$ </summary>
    '$$ <param name="booContinueOnError">OnError Property (Default is True)</param>
    '$$ <param name="intMajorVersion">Version of QBXML Spec Supported by Quickbooks (PRIMARYQBMAJORVERSION Constant)</param>
    '$$ <param name="intMinorVersion">Version of QBXML Spec Supported by QuickBooks (PRIMARYQBMINORVERSION Constant)</param>
    Public Function SetRequestObject(Optional ByVal booContinueOnError As Boolean = True, Optional ByVal intMajorVersion As Integer = PRIMARYQBMAJORVERSION, Optional ByVal intMinorVersion As Integer = PRIMARYQBMINORVERSION) As IMsgSetRequest
        ' The first call reads MyQuickBooksCountry, which may begin the session and throws for
        ' editions other than US or Canadian. The defaults give version 13.0; a version outside
        ' the Short range raises an OverflowException in CShort.
        SetRequestObject = QBConnection.CreateMsgSetRequest(MyQuickBooksCountry, CShort(intMajorVersion), CShort(intMinorVersion))

        'set the OnError attribute IMPORTANT	
        If booContinueOnError Then
            ' roeContinue lets later requests in the set run after one fails; roeStop halts the
            ' set at the first error.
            SetRequestObject.Attributes.OnError = ENRqOnError.roeContinue
        Else
            SetRequestObject.Attributes.OnError = ENRqOnError.roeStop
        End If
    End Function

    ' IMPORTANT QBFC REQUIREMENT	
    ' Function to determine if the Quickbooks company file is a US of Canadian edition.	
    ' This is not code change is needed to this code	
    '$$ <summary>
    '$$    Function to determine if the Quickbooks company file is a US or Canadian edition.
    '$$ </summary>
    Private Function SetQuickBooksCountry() As String
        ' Only the first entry of QBXMLVersionsForSession is examined. Anything that contains none
        ' of CA, UK, OZ or AU counts as US.
        Try
            'Get the current qbXML version supported
            Dim CurrentVersion() As String = CType(QBConnection.QBXMLVersionsForSession, String())

            'Check for Canadian format
            If InStr(1, CurrentVersion(0), "CA") > 0 Then
                SetQuickBooksCountry = "CA"
            Else

                'Check for international formats not supported at this time
                If InStr(1, CurrentVersion(0), "UK") > 0 Or InStr(1, CurrentVersion(0), "OZ") > 0 Or InStr(1, CurrentVersion(0), "AU") > 0 Then
                    ' Caught below and wrapped again, so callers see the outer message with this
                    ' exception as the inner one.
                    Throw New ApplicationException("Err in QuickBooksCountry: The version of QuickBooks running is not a US or Canadian edition." & vbCrLf & "This program will not work on non US or Canadian editions.")
                End If
                SetQuickBooksCountry = "US"
            End If
        Catch ex As Exception
            WriteOutToLog(ex, False, "Unable to determine if the version of QuickBooks running is US or Canadian edition.")
            ' Every failure ends in a throw, so this function never returns an empty country.
            Throw New ApplicationException("Err in QuickBooksCountry: Unable to determine if the version of QuickBooks running is US or Canadian edition." + vbNewLine + _
                        "This program will not work on non US or Canadian editions.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True for status 0 and False for any other status, and hands the response back
    ''' through Response. A missing response list returns False without setting Response. Every
    ''' error, including a Nothing message set, leaves as an ApplicationException.
    ''' </summary>
    Public Shared Function CheckQBResponseForErrors(ByVal responseMsgSet As IMsgSetResponse, ByVal country As String, ByRef Response As IResponse) As Boolean

        Try
            If responseMsgSet Is Nothing Then
                Throw New ApplicationException("The response message set is empty.")
            End If

            ' Holds the IResponseList Interface	
            Dim responseList As IResponseList = responseMsgSet.ResponseList

            ' Sometimes there is no response list even though a status code is returned.	
            ' Such as invoice add.  In this case QB will add the invoice and only return a statusCode	

            If Not responseList Is Nothing Then
                ' A count of zero also fails here, so the loop below runs exactly once.
                If responseList.Count() <> 1 Then
                    Throw New ApplicationException("Err in CheckQBResponseForErrors: Quickbooks has returned multiple results sets when only one was expected")
                End If
                For m As Integer = 0 To responseList.Count - 1
                    Response = responseList.GetAt(m)
                    'Check the status code of the response	

                    If Response.StatusCode = 0 Then
                        ' The statusCode and statusMessage may contain information other than an error
                        ' In some cases a statusCode greater than zero will be returned when QuickBooks
                        ' still succeeds in executing the request.  

                        ' can hold failed data to allow users to determine reasons for invoice insertion failure 	

                        If Not response.Detail Is Nothing Then
                            ' this result is only populated when a query could not find a match or returned zero results. Use of result set will be application dependent and most useful when response could not found the data. User can use the unprocessed transaction caused by a mismatch to create Job set costs, Purchase Orders, or adjust to current conditions.	
                            'check the returned data and take appropriate action 	
                            'add the transaction to an unprocessed transaction	

                            'unprocessed transactions can be processed or deleted by adjusting source txn or mapping	
                            'Create Purchase Order or job transaction for any cost overruns	
                        End If

                        'Return that there are no errors in the QBXML and response file	
                        Return True
                    Else
                        Return False
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception from the checks is logged and rethrown as an ApplicationException that
            ' carries the original message.
            writeOutToLog(ex, False, "QuickBooks Returned an error: " + ex.Message.ToString())
            Throw New ApplicationException("Err in CheckQBResponseForErrors: QuickBooks Returned an error:" + Chr(13) & Chr(10) + ex.Message.ToString())
        End Try
    End Function
    ''' <summary>
    ''' Never throws: a Nothing message set, a missing or empty response list, or a non-zero status
    ''' all end with a return value of False. Only the first response is examined.
    ''' </summary>
    Public Shared Function CheckQBResponseForErrors(ByVal responseMsgSet As IMsgSetResponse, ByVal country As String) As Boolean
        Dim response As IResponse
        Try
            If responseMsgSet Is Nothing Then
                Return False
            End If

            ' Holds the IResponseList Interface	
            Dim responseList As IResponseList = responseMsgSet.ResponseList

            ' Sometimes there is no response list even though a status code is returned.	
            ' Such as invoice add.  In this case QB will add the invoice and only return a statusCode	

            If responseList Is Nothing Then
                Return False
            End If

            For i As Integer = 0 To responseList.Count() - 1
                response = responseList.GetAt(i)

                'Check the status code of the response	

                If response.StatusCode = 0 Then
                    ' The statusCode and statusMessage may contain information other than an error
                    ' In some cases a statusCode greater than zero will be returned when QuickBooks
                    ' still succeeds in executing the request.  
                    ' can hold failed data to allow users to determine reasons for invoice insertion failure 	

                    If Not response.Detail Is Nothing Then
                        ' this result is only populated when a query could not find a match or returned zero results. Use of result set will be application dependent and most useful when response could not found the data. User can use the unprocessed transaction caused by a mismatch to create Job set costs, Purchase Orders, or adjust to current conditions.	
                        'check the returned data and take appropriate action 	
                        'add the transaction to an unprocessed transaction	

                        'unprocessed transactions can be processed or deleted by adjusting source txn or mapping	
                        'Create Purchase Order or job transaction for any cost overruns	
                    End If

                    'Return that there are no errors in the QBXML and response file	
                    Return True
                Else
                    'If the status code is not 0 then an error	
                    'has occured and the function should raise an error	
                    Throw New ApplicationException("Err in CheckQBResponseForErrors: QuickBooks Returned an error:" + Chr(13) & Chr(10) + response.StatusMessage)
                End If
            Next

        Catch ex As Exception
            writeOutToLog(ex, False, "Critical error in checkingQB for errors")
            ' A non-zero status is shown to the user in a modal dialog, and the function then
            ' returns False.
            MsgBox("Err in CheckQBResponseForErrors: Critical error in checkingQB for errors", MsgBoxStyle.Critical)
        End Try

    End Function
    ''' <summary>
    ''' Like the first overload, except that the response type is compared only when Response.Detail
    ''' is not Nothing.
    ''' </summary>
    Public Shared Function CheckQBResponseForErrors(ByVal responseMsgSet As IMsgSetResponse, ByVal country As String, ByRef Response As IResponse, ByVal ExpectedResponse As IResponseType) As Boolean

        Try
            If responseMsgSet Is Nothing Then
                Throw New ApplicationException("The response message set is empty.")
            End If

            ' Holds the IResponseList Interface	
            Dim responseList As IResponseList = responseMsgSet.ResponseList

            ' Sometimes there is no response list even though a status code is returned.	
            ' Such as invoice add.  In this case QB will add the invoice and only return a statusCode	

            If responseList Is Nothing Then
                ' The dialog is shown and the function returns False without setting Response.
                MsgBox("Responselist is empty. Returning to calling program with no error checking")
                Exit Function
            End If
            If responseList.Count() <> 1 Then
                Throw New ApplicationException("Err in CheckQBResponseForErrors: Quickbooks has returned multiple results sets when only one was expected")
            End If

            For m As Integer = 0 To responseList.Count - 1
                Response = responseList.GetAt(m)

                'Check the status code of the response	
                If Response.StatusCode = 0 Then
                    ' The statusCode and statusMessage may contain information other than an error
                    ' In some cases a statusCode greater than zero will be returned when QuickBooks
                    ' still succeeds in executing the request.  

                    ' can hold failed data to allow users to determine reasons for invoice insertion failure 	

                    If Not Response.Detail Is Nothing Then

                        If Response.Type.GetValue() <> ExpectedResponse.GetValue() Then
                            Throw New ApplicationException("Err in CheckQBResponseForErrors: QuickBooks returned a response of " & Response.Type.GetAsString() & " but the application was expecting " & ExpectedResponse.GetAsString())
                        Else
                            ' this result is only populated when a query could not find a match or returned zero results. Use of result set will be application dependent and most useful when response could not found the data. User can use the unprocessed transaction caused by a mismatch to create Job set costs, Purchase Orders, or adjust to current conditions.	
                            'check the returned data and take appropriate action 	
                            'add the transaction to an unprocessed transaction	
                            'unprocessed transactions can be processed or deleted by adjusting source txn or mapping	
                            'Create Purchase Order or job transaction for any cost overruns	
                        End If
                    End If

                    'Return that there are no errors in the QBXML and response file	
                    Return True
                Else
                    Return False
                End If
            Next

        Catch t As ApplicationException
            writeOutToLog(t)
            Throw
        Catch ex As Exception
            writeOutToLog(ex, False, "QuickBooks Returned an error")
            Throw New ApplicationException("QuickBooks Returned an error:" + Chr(13) & Chr(10) + ex.Message.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Shows a message only for a non-zero status; a status of 0 displays nothing.
    ''' </summary>
    Private Sub DisplayQueryErrors(ByVal responseMsgSet As IResponse)
        Dim statusCode As Integer = responseMsgSet.StatusCode
        Dim statusMessage As String = responseMsgSet.StatusMessage
        Dim statusSeverity As String = responseMsgSet.StatusSeverity

        'Display critical errors	
        If statusCode <> 0 Then
            MsgBox("Err in DisplayQueryErrors: QuickBooks has returned the following important error:" & _
            vbCrLf & vbCrLf & "StatusCode: " & statusCode & vbCrLf & vbCrLf & _
            "StatusMessage: " & statusMessage.Replace("""""", "<empty>") & vbNewLine & vbNewLine & _
            "StatusSeverity: " & statusSeverity)
        End If
    End Sub
    ' </QBFC CODE END>
End Class
