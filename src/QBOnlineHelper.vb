' Connects the desktop program to QuickBooks Online through Intuit's IPP SDK: interactive OAuth2
' sign-in, token refresh, paged entity queries, company and preference lookup, and trial balance
' and general ledger reports. getAuthTicketInfo decides between refreshing an existing ticket and
' a browser login, and the resulting AuthTicketInfo is then passed into every query and report
' method. Each of those builds a fresh ServiceContext through GetServiceContext, using the
' configured base URL and minor version "29". GetQBOListdata counts rows first and then pages
' through getCollection, while getCollection and getCount retry throttled calls. The OAuth client
' settings are fixed per instance by the constructor.
Imports EO.WebBrowser
Imports System.Text
Imports System.Threading
Imports Intuit.Ipp.Core
Imports Intuit.Ipp.Data
Imports Intuit.Ipp.OAuth2PlatformClient
Imports Intuit.Ipp.QueryFilter
Imports Intuit.Ipp.ReportService
Imports Intuit.Ipp.Security

Public Class QBOnlineHelper
    ''' <summary>
    ''' Holds the access token, the company realm id and the refresh token between calls. The fields
    ''' start as empty strings, so a new instance fails the all-three-present test in
    ''' getAuthTicketInfo and leads to an interactive login.
    ''' </summary>
    Public Class AuthTicketInfo
        Public authTicket As String = ""
        Public realmId As String = ""
        Public refreshToken As String = ""
    End Class

    Private _clientId As String
    Private _clientSecret As String
    Private _redirectURL As String
    Private _environment As String
    Private Shared _glRptColumns As Column()
    Private _queryBaseUrl As String

    ''' <summary>
    ''' Only stores the settings. environment is later handed to OAuth2Client, and queryBaseUrl
    ''' becomes the QBO base URL of every ServiceContext built by GetServiceContext.
    ''' </summary>
    Public Sub New(
            ByVal clientId As String,
            ByVal clientSecret As String,
            ByVal redirectURL As String,
            ByVal environment As String,
            ByVal queryBaseUrl As String
        )
        _clientId = clientId
        _clientSecret = clientSecret
        _redirectURL = redirectURL
        _environment = environment
        _queryBaseUrl = queryBaseUrl
    End Sub
    ''' <summary>
    ''' Backslash-escapes single quotes so a value can sit inside a quoted literal of a query
    ''' string; for example Joe's becomes Joe\'s.
    ''' </summary>
    Function EscapeText(ByVal inString As String) As String
        Return Replace(inString, "'", "\'")
    End Function
    ''' <summary>
    ''' With an empty queryTable the query runs once, exactly as given, and no paging clause is
    ''' added. A non-empty queryTable only switches on counting and paging; its value is not
    ''' otherwise read. A null page from getCollection adds nothing. Every exception reaches the
    ''' caller.
    ''' </summary>
    Public Function GetQBOListdata(Of t As IEntity)(
            queryString As String,
            _authTicketInfo As AuthTicketInfo,
            Optional queryTable As String = ""
        ) As List(Of t)
        Dim MyList As New List(Of t)

        Try
            If String.IsNullOrEmpty(queryTable) Then
                Dim _returnData As IReadOnlyCollection(Of t) = getCollection(Of t)(queryString, _authTicketInfo)
                If _returnData IsNot Nothing Then
                    For Each obj In _returnData
                        MyList.Add(obj)
                    Next
                End If
            Else
                Dim startRow As Integer = 1
                Dim pageSize As Integer = 100
                Dim numberOfRows As Integer = 0
                ' Paging needs the row count of queryString's rows first (its WHERE included).
                ' queryString must not already contain StartPosition or MaxResults, because those
                ' clauses are appended to it here.
                Dim countQuery = "SELECT COUNT(*) " & queryString.Substring(queryString.IndexOf("FROM", StringComparison.OrdinalIgnoreCase))
                numberOfRows = getCount(Of t)(countQuery, _authTicketInfo)


                ' Zero rows also takes this branch, so a single request is sent with MaxResults
                ' 100.
                If numberOfRows <= pageSize Then
                    Dim _returnData As IReadOnlyCollection(Of t) = getCollection(Of t)(queryString & " MaxResults " & pageSize.ToString, _authTicketInfo)
                    If _returnData IsNot Nothing Then
                        For Each obj In _returnData
                            MyList.Add(obj)
                        Next
                    End If


                Else
                    ' StartPosition is 1-based and advances by pageSize. For 250 rows the requests
                    ' start at 1, 101 and 201, and the loop ends once startRow reaches 301.
                    While (startRow <= numberOfRows)
                        Dim _returnData As IReadOnlyCollection(Of t) = getCollection(Of t)(queryString & " StartPosition " & startRow.ToString & " MaxResults " & pageSize.ToString, _authTicketInfo)
                        If _returnData IsNot Nothing Then
                            For Each obj In _returnData
                                MyList.Add(obj)
                            Next
                        End If
                        startRow += pageSize
                    End While
                End If
            End If


        Catch ex As Exception
            Throw ex
        End Try
        Return MyList
    End Function
    ''' <summary>
    ''' Runs one query with a ServiceContext pinned to minor version "29". Only an exception whose
    ''' message is exactly "429" is retried. Each retry first sleeps 2 seconds, and the 11th
    ''' consecutive failure raises count to 11, which passes backoff and rethrows. That gives at
    ''' most 11 attempts and about 22 seconds of waiting. Any other exception propagates at once.
    ''' </summary>
    Private Function getCollection(Of t As IEntity)(
            queryString As String,
            _authTicketInfo As AuthTicketInfo
        ) As IReadOnlyCollection(Of t)
        Dim count As Integer
        Dim svcCtxt As ServiceContext
        Dim queryService As QueryService(Of t)
        Dim retCollection As IReadOnlyCollection(Of t)
        Dim backoff As Integer = 10
        Try
            svcCtxt = GetServiceContext(_authTicketInfo, "29")
            queryService = New QueryService(Of t)(svcCtxt)
            Do
                Try
                    retCollection = queryService.ExecuteIdsQuery(queryString)
                    Exit Do
                Catch ex As Exception
                    If ex.Message = "429" Then
                        System.Threading.Thread.Sleep(2000)
                        count += 1
                        If count > backoff Then
                            Throw ex
                        End If
                    Else
                        Throw ex
                    End If
                End Try
            Loop
        Catch ex As Exception
            Throw ex
        End Try
        Return retCollection
    End Function
    ''' <summary>
    ''' Uses the same retry rule as getCollection (exact "429" message, 2-second sleeps, rethrow on
    ''' the 11th failure). The result is the Count of the collection that the query returns.
    ''' </summary>
    Private Function getCount(Of t As IEntity)(
            queryString As String,
            _authTicketInfo As AuthTicketInfo
        ) As Integer
        Dim returnInt As Integer
        Dim count As Integer
        Dim svcCtxt As ServiceContext
        Dim queryService As QueryService(Of t)
        Dim backoff As Integer = 10
        Try

            svcCtxt = GetServiceContext(_authTicketInfo, "29")
            queryService = New QueryService(Of t)(svcCtxt)
            Do
                Try
                    returnInt = queryService.ExecuteIdsQuery(queryString).Count
                    Exit Do
                Catch ex As Exception
                    If ex.Message = "429" Then
                        System.Threading.Thread.Sleep(2000)
                        count += 1
                        If count > backoff Then
                            Throw ex
                        End If
                    Else
                        Throw ex
                    End If
                End Try
            Loop
        Catch ex As Exception
            Throw ex
        End Try
        Return returnInt
    End Function

    ''' <summary>
    ''' Returns the company name from the first CompanyInfo row. It returns Nothing when no row
    ''' comes back or when any exception occurs, because the Catch only reads the message and
    ''' continues.
    ''' </summary>
    Function CompanyInfoService(_authTicketInfo As AuthTicketInfo)
        Dim infoString As String = Nothing
        Try
            Dim serviceContext As ServiceContext = GetServiceContext(_authTicketInfo, "29")
            Dim infoQueryService As New QueryService(Of CompanyInfo)(serviceContext)
            Dim companyInfo = infoQueryService.ExecuteIdsQuery("SELECT * FROM CompanyInfo").FirstOrDefault()
            If companyInfo IsNot Nothing Then
                infoString = companyInfo.CompanyName
            End If
        Catch ex As Exception
            Dim _message = ex.Message

        End Try
        Return infoString
    End Function

    ''' <summary>
    ''' Sets ServicePointManager.SecurityProtocol, which is process-wide, so TLS 1.2 applies to
    ''' every later HTTP call in the program. It then builds an OAuth2 validator from the access
    ''' token and points QBO calls at _queryBaseUrl with the given minor version.
    ''' </summary>
    Function GetServiceContext(_authTicketInfo As AuthTicketInfo, Optional minorVersion As String = "29") As ServiceContext
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Dim oauthValidator As New OAuth2RequestValidator(_authTicketInfo.authTicket)
        Dim serviceContext As New ServiceContext(_authTicketInfo.realmId, IntuitServicesType.QBO, oauthValidator)
        serviceContext.IppConfiguration.BaseUrl.Qbo = _queryBaseUrl
        serviceContext.IppConfiguration.MinorVersion.Qbo = minorVersion

        Return serviceContext
    End Function
    ''' <summary>
    ''' Builds a separate helper from QBOStarterMethodHelper.qboConnection and qboEnvironment
    ''' instead of using this instance's settings. An empty ClientID throws, and the outer Catch
    ''' swallows that, so the function ends without a Return and yields Nothing. Query errors are
    ''' shown in a message box instead, and mapping then continues with whichever list was loaded.
    ''' </summary>
    Public Function GetCompanyInfo(_authTicketInfo As AuthTicketInfo) As PCCompanyInfo
        Try
            Dim companyinfoOnline As New CompanyInfo
            Dim Prefs As New Preferences
            Dim myPcCoInfo As New PCCompanyInfo
            Dim _infolist As List(Of CompanyInfo)
            Dim _prefslist As List(Of Preferences)

            If String.IsNullOrEmpty(QBOStarterMethodHelper.qboConnection.ClientID) Then
                Throw New Exception("No Valid QBO Connection")
            Else
                Dim myHelper As New QBOnlineHelper(QBOStarterMethodHelper.qboConnection.ClientID, QBOStarterMethodHelper.qboConnection.ClientSecret, QBOStarterMethodHelper.qboConnection.RedirectURL, QBOStarterMethodHelper.qboEnvironment, QBOStarterMethodHelper.qboConnection.QueryBaseURL)
                Try
                    ' Both lookups are skipped when realmId is empty, which leaves both lists
                    ' Nothing and returns an empty PCCompanyInfo.
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        Dim _getListQueryString As String = "SELECT * FROM CompanyInfo"
                        _infolist = myHelper.GetQBOListdata(Of CompanyInfo)(_getListQueryString, _authTicketInfo)
                    End If
                    If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
                        Dim _getListQueryString As String = "SELECT * FROM Preferences"
                        _prefslist = myHelper.GetQBOListdata(Of Preferences)(_getListQueryString, _authTicketInfo)
                    End If
                Catch ex As Exception
                    MessageBox.Show("There was an error accessing QuickBooks Online " & vbLf & vbLf & ex.Message, "File Selection", MessageBoxButtons.OK)
                End Try
            End If
            If _prefslist IsNot Nothing Then
                ' Only the first Preferences row is used. An empty list would make the index throw
                ' into the outer Catch, which makes the result Nothing.
                Prefs = _prefslist(0)
                ' When no book close date is specified, the closing date is set to an empty
                ' string.
                If Prefs.AccountingInfoPrefs.BookCloseDateSpecified Then
                    myPcCoInfo.QBClosingDate = Prefs.AccountingInfoPrefs.BookCloseDate
                Else
                    myPcCoInfo.QBClosingDate = ""
                End If
                ' The preference is read through its string form, so CBool receives "True" or
                ' "False".
                myPcCoInfo.IsUsingAccountNumbers = CBool(Prefs.AccountingInfoPrefs.UseAccountNumbers.ToString)
                myPcCoInfo.IsRequiringAccounts = Prefs.AccountingInfoPrefs.RequiresAccounts
                ' Class tracking counts as on only when the Specified flag is set and the value
                ' itself is True.
                myPcCoInfo.IsUsingClassTracking = Prefs.AccountingInfoPrefs.ClassTrackingPerTxnSpecified AndAlso Prefs.AccountingInfoPrefs.ClassTrackingPerTxn
                myPcCoInfo.IsUsingAuditTrail = False
                myPcCoInfo.ReportBasis = Prefs.ReportPrefs.ReportBasis.ToString
                ' A multi-currency company is only logged; its home currency is still copied below
                ' as if it had a single currency.
                If Prefs.CurrencyPrefs.MultiCurrencyEnabled Then
                    writeOutToLog("Found an unsupported multi-currency implementation.")
                End If
                myPcCoInfo.QBCurrency = Prefs.CurrencyPrefs.HomeCurrency.Value.ToString
            End If
            If _infolist IsNot Nothing Then
                ' Fills the name, country and the ticket values into PCCompanyInfo, using the
                ' realm id as the file identifier.
                companyinfoOnline = _infolist(0)
                With myPcCoInfo
                    .CompanyName = companyinfoOnline.CompanyName.ToString
                    .QBCountry = companyinfoOnline.Country
                    .ActiveFileGUID = _authTicketInfo.realmId.ToString
                    .AccessToken = _authTicketInfo.authTicket.ToString
                    .Refreshtoken = _authTicketInfo.refreshToken.ToString
                End With
            End If
            Return myPcCoInfo
        Catch ex As Exception
            Dim _message = ex.Message
        Finally

        End Try


    End Function

    ''' <summary>
    ''' The dates are passed through as the strings given. With summarize_column_by set to "Total",
    ''' the report is returned as a single total column rather than being split by period. Errors
    ''' propagate to the caller.
    ''' </summary>
    Public Function GetTrialbalance(_authTicketInfo As AuthTicketInfo, formattedStartDate As String, formattedEndDate As String, Optional strAccountmethod As String = "Accrual") As Report
        Dim returnReport As Report
        Try
            Dim serviceContext As ServiceContext = GetServiceContext(_authTicketInfo, "29")
            Dim reportService As New ReportService(serviceContext)
            reportService.accounting_method = strAccountmethod
            reportService.start_date = formattedStartDate
            reportService.end_date = formattedEndDate
            reportService.summarize_column_by = "Total"
            returnReport = reportService.ExecuteReport("TrialBalance")

        Catch ex As Exception
            Throw ex
        End Try

        Return returnReport
    End Function


    ''' <summary>
    ''' Always uses the accrual basis and requests the listed columns. Any exception is logged and
    ''' Nothing is returned, so callers must test for Nothing.
    ''' </summary>
    Public Function GetGeneralLedgerReport(_authTicketInfo As AuthTicketInfo, StartDate As String, endate As String) As Intuit.Ipp.Data.Report
        Try
            Dim serviceContext As ServiceContext = GetServiceContext(_authTicketInfo, "29")
            Dim infoQueryService As New QueryService(Of GeneralLedger)(serviceContext)

            Dim reportService As New ReportService(serviceContext)
            reportService.accounting_method = "Accrual"
            reportService.start_date = StartDate
            reportService.end_date = endate
            reportService.columns = "tx_date,txn_type,doc_num,name,memo,split_acc,klass_name,dept_name,subt_nat_amount,subt_nat_home_amount,subt_nat_amount_home_nt,subt_nat_amount_nt"

            Return reportService.ExecuteReport("GeneralLedger")


        Catch ex As Exception
            Dim _message = ex.Message
            writeOutToLog(ex)
            Return Nothing
        End Try


    End Function
    ''' <summary>
    ''' Builds an authorization URL with the Accounting scope and shows AuthFormChrome modally;
    ''' after the dialog closes, its RealmId and Code are read. If no realm id was captured, for
    ''' example because the dialog was closed early, the ticket comes back with all fields empty.
    ''' Otherwise the code is exchanged for tokens before the form is disposed by Using.
    ''' </summary>
    Public Async Function loginWebChromeAsync() As Threading.Tasks.Task(Of AuthTicketInfo)
        Dim _authTicketInfo = New AuthTicketInfo
        Dim sb As New StringBuilder()
        Dim oauthClient = New OAuth2Client(_clientId, _clientSecret, _redirectURL, _environment)
        Dim options As List(Of OidcScopes) = New List(Of OidcScopes)
        options.Add(OidcScopes.Accounting)
        Dim authorizeUri As String = oauthClient.GetAuthorizationURL(options)
        Using form As New AuthFormChrome
        form.Initialize(authorizeUri, _redirectURL)
        form.ShowDialog()

        If form.RealmId IsNot Nothing AndAlso Not String.IsNullOrEmpty(form.RealmId) Then
            _authTicketInfo.realmId = form.RealmId
            Dim tokenResp = Await oauthClient.GetBearerTokenAsync(form.Code)
            _authTicketInfo.authTicket = tokenResp.AccessToken
            _authTicketInfo.refreshToken = tokenResp.RefreshToken
        End If
        End Using

        Return _authTicketInfo
    End Function
    ''' <summary>
    ''' Overwrites both tokens in place on the object passed in and returns that same object. A
    ''' failed refresh throws an exception whose message starts with "Unauthorized: ", which
    ''' getAuthTicketInfoFromReferesh looks for.
    ''' </summary>
    Public Async Function refreshToken(_authTicketInfo As AuthTicketInfo) As Threading.Tasks.Task(Of AuthTicketInfo)
        Dim oauthClient = New OAuth2Client(_clientId, _clientSecret, _redirectURL, _environment)
        Dim tokenResp = Await oauthClient.RefreshTokenAsync(_authTicketInfo.refreshToken)
        If tokenResp.IsError Then
            Throw New Exception("Unauthorized: " & tokenResp.Error)
        End If
        _authTicketInfo.authTicket = tokenResp.AccessToken
        _authTicketInfo.refreshToken = tokenResp.RefreshToken

        Return _authTicketInfo
    End Function
    ''' <summary>
    ''' The refresh path needs all three values to be non-empty. If any one is missing, a new
    ''' interactive login replaces the ticket entirely, using this instance's environment.
    ''' </summary>
    Public Async Function getAuthTicketInfo(_authTicketInfo As AuthTicketInfo) As Threading.Tasks.Task(Of AuthTicketInfo)
        Try

            If Not String.IsNullOrEmpty(_authTicketInfo.refreshToken) AndAlso Not String.IsNullOrEmpty(_authTicketInfo.realmId) AndAlso Not String.IsNullOrEmpty(_authTicketInfo.authTicket) Then

                _authTicketInfo = Await getAuthTicketInfoFromReferesh(_authTicketInfo)
            Else
                _authTicketInfo = Await getAuthTicketInfoFromLogin(_environment)

            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return _authTicketInfo
    End Function
    ''' <summary>
    ''' Falls back to a browser login when the refresh token is empty or when the refresh fails with
    ''' a message containing "Unauthorized". Any other refresh failure is rethrown.
    ''' </summary>
    Public Async Function getAuthTicketInfoFromReferesh(_authTicketInfo As AuthTicketInfo) As Threading.Tasks.Task(Of AuthTicketInfo)
        Dim _needToAuth As Boolean = False
        If String.IsNullOrEmpty(_authTicketInfo.refreshToken) Then
            ' we need to do a login
            _needToAuth = True
        End If
        If Not _needToAuth Then
            Try
                _authTicketInfo = Await refreshToken(_authTicketInfo)
            Catch ex As Exception
                If ex.Message.IndexOf("Unauthorized") >= 0 Then
                    _needToAuth = True
                Else
                    Throw ex
                End If

            End Try
        End If
        If _needToAuth Then
            _authTicketInfo = Await loginWebChromeAsync()
        End If
        Return _authTicketInfo
    End Function
    ''' <summary>
    ''' Creates a helper that copies this instance's settings except the environment, which comes
    ''' from qboEnvironment, and runs the browser login on it.
    ''' </summary>
    Public Async Function getAuthTicketInfoFromLogin(qboEnvironment As String) As Threading.Tasks.Task(Of AuthTicketInfo)
        Dim _authTicketInfo As AuthTicketInfo
        Dim newQBOHelper As New QBOnlineHelper(_clientId, _clientSecret, _redirectURL, qboEnvironment, _queryBaseUrl)
        ' we need to do a login
        _authTicketInfo = Await newQBOHelper.loginWebChromeAsync()
        Return _authTicketInfo
    End Function
    ''' <summary>
    ''' Shared, so every instance and caller reads and writes the same list for as long as the
    ''' process runs.
    ''' </summary>
    Public Shared generalLedgerItems As New List(Of GeneralLedgerData)
End Class
