''' <summary>
''' Holds a company file's identity, settings flags, report basis and access tokens. Country and
''' currency start as US and USD until set otherwise, and every token expiry field is kept as a
''' string.
''' </summary>
Public Class PCCompanyInfo
    Public ActiveFileGUID As String
    Public CompanyName As String
    Public QBClosingDate As String
    Public IsUsingAccountNumbers As Boolean
    Public IsRequiringAccounts As Boolean
    Public IsUsingClassTracking As Boolean
    Public IsUsingAuditTrail As Boolean
    Public ReportBasis As String
    Public ReportType As String
    Public GUIDType As String = "Q"
    Public QBCountry As String = "US"
    Public QBCurrency As String = "USD"
    Public AccessToken As String
    Public AccessTokenExpiration As String
    Public Refreshtoken As String
    Public Expiresin As String
End Class
