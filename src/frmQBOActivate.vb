' Authorizes a QuickBooks Online company from a dialog and records its details. The connect button
' builds a new shared connection and awaits a login that yields a ticket with a realm ID. It then
' fetches the company info, keeps the company's name and GUID in the public fields, and calls
' GetCompanyInformation. That method fetches the info again and saves it through the data-access
' layer, using the connection string given to the constructor.
Imports Intuit.Ipp.Data
Public Class frmQBOActivate
  ''' <summary>
  ''' Set from the returned company in the click handler; they keep "none" when the handler stops
  ''' before that point.
  ''' </summary>
  Public QBOCompanyGUID As String = "none"
  Public QBOCompanyName As String = "none"
  Private _accountingDAL As New QBODAL
  ''' <summary>
  ''' Passed to SaveCompanyDetails; it stays empty when the constructor gets no argument.
  ''' </summary>
  Private _strPartnerGLXConnectionString As String = ""

  ''' <summary>
  ''' Create instance of form
  ''' </summary>
  Sub New(Optional strPartnerDSN As String = "")

    ' This call is required by the designer.
    InitializeComponent()
    _strPartnerGLXConnectionString = strPartnerDSN
  End Sub
  Private Sub frmQBOActivate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Me.CenterToScreen()
    Me.BackColor = Color.White
  End Sub
  Function GetCompanyInformation(ByVal _authTicketInfo As QBOnlineHelper.AuthTicketInfo) As String
    Try
      ' With no client ID configured, the method does no work and goes straight to its return.
      If Not String.IsNullOrEmpty(QBOStarterMethodHelper.qboConnection.ClientID) Then


        ' Get Company Info From QBO
        Dim _qboHelper As New QBOnlineHelper(QBOStarterMethodHelper.qboConnection.ClientID, QBOStarterMethodHelper.qboConnection.ClientSecret, QBOStarterMethodHelper.qboConnection.RedirectURL, QBOStarterMethodHelper.qboEnvironment, QBOStarterMethodHelper.qboConnection.QueryBaseURL)
        Dim _companyInfo As PCCompanyInfo
        ' A ticket without a realm ID throws here, and the Catch below shows "NoQBOConnection" to
        ' the user.
        If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then
          _companyInfo = _qboHelper.GetCompanyInfo(_authTicketInfo)
        Else
          Throw New Exception("NoQBOConnection")
        End If




        If _companyInfo IsNot Nothing Then
          ' Failures here and in the throws above are only shown in a message box and never
          ' rethrown, so the caller gets a normal return either way.
          _accountingDAL.SaveCompanyDetails(_strPartnerGLXConnectionString, "15", _companyInfo, License.GetCustomerId.ToString, License.getCustomersPartnerId(), _authTicketInfo.realmId.ToString, "Q")

        Else
          Throw New Exception("NoCompanyDataReturned")
        End If

      End If
    Catch ex As Exception
      MessageBox.Show("There was an error accessing QuickBooks Online " & vbLf & vbLf & ex.Message, "File Selection", MessageBoxButtons.OK)

    End Try
    Return Me.CompanyName
  End Function

  Private Async Sub cmdConnect_to_QBO_Click(sender As Object, e As EventArgs) Handles cmdConnect_to_QBO.Click
    Dim _companyInfo As New PCCompanyInfo


    ' Replaces any earlier connection in the shared helper; GetCompanyInformation reads this same
    ' instance.
    QBOStarterMethodHelper.qboConnection = New QBOStarterClassHelper.QBOConnection

    ' Leaving here is outside the Try, so the Finally does not run and the form stays open.
    If String.IsNullOrEmpty(QBOStarterMethodHelper.qboConnection.ClientID) Then
      Exit Sub
    End If

    Dim _authTicketInfo As New QBOnlineHelper.AuthTicketInfo

    Try
      Dim _qboHelper As New QBOnlineHelper(QBOStarterMethodHelper.qboConnection.ClientID, QBOStarterMethodHelper.qboConnection.ClientSecret, QBOStarterMethodHelper.qboConnection.RedirectURL, QBOStarterMethodHelper.qboEnvironment, QBOStarterMethodHelper.qboConnection.QueryBaseURL)
      ' Awaiting keeps the UI responsive during login; every later call uses the realm ID from
      ' this ticket.
      _authTicketInfo = Await _qboHelper.getAuthTicketInfoFromLogin(QBOStarterMethodHelper.qboEnvironment)
      Threading.Thread.Sleep(2000)

      If Not String.IsNullOrEmpty(_authTicketInfo.realmId) Then

        Dim strQuery As String = "SELECT * FROM CompanyInfo  "
        _qboHelper.GetQBOListdata(Of CompanyInfo)(strQuery, _authTicketInfo, "CompanyInfo")

      End If


      _companyInfo = _qboHelper.GetCompanyInfo(_authTicketInfo)

      If _companyInfo Is Nothing Then
        MessageBox.Show("There was an error authorizing QuickBooks Online ", "File Selection", MessageBoxButtons.OK)
        Exit Sub
      Else


        ' Both branches copy the same two values, so a "none" GUID passes straight through to
        ' QBOCompanyGUID.
        If _companyInfo.ActiveFileGUID = "none" Then
          QBOCompanyGUID = _companyInfo.ActiveFileGUID
          QBOCompanyName = _companyInfo.CompanyName
        Else

          QBOCompanyName = _companyInfo.CompanyName
          QBOCompanyGUID = _companyInfo.ActiveFileGUID

        End If


        ' Calls GetCompanyInformation with the same ticket, which fetches the company again and
        ' saves it.
        If GetCompanyInformation(_authTicketInfo) = "NoCompanyDataReturned" Then
          Throw New Exception("No Company Data Returned from QBO")
        End If

      End If
    Catch ex As Exception
      ' Any failure in the Try is logged here, and the Finally then closes the form.
      modStandardFunctions.writeOutToLog(ex, True, "There was an error in the QuickBooks Online authorization process")
    Finally
      ' The form closes on every outcome inside the Try, failure included, so callers must check
      ' QBOCompanyGUID for "none". Closing (not hiding) ends the dialog and gives its owner back
      ' on every platform; Mono leaves the owner of a hidden dialog disabled.
      Me.Close()
    End Try
  End Sub
End Class
