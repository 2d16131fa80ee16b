' Stand-in for the QuickBooks Online SDK's OAuth 2 client and request validator (Intuit.Ipp.Security,
' Intuit.Ipp.OAuth2PlatformClient). Sign-in is a service that is not rebuilt: no network call is made,
' any authorization code is taken and answered with new tokens, and a refresh token is taken only if
' this process issued it; any other is answered with an error.
Namespace Intuit.Ipp.Security

    Public Class OAuth2RequestValidator
        Friend ReadOnly Property AccessToken As String

        Public Sub New(accessToken As String)
            Me.AccessToken = accessToken
        End Sub
    End Class

End Namespace

Namespace Intuit.Ipp.OAuth2PlatformClient

    Public Enum OidcScopes
        Accounting
    End Enum

    Public Class TokenResponse
        Public Property AccessToken As String
        Public Property RefreshToken As String
        Public Property IsError As Boolean
        Public Property [Error] As String
    End Class

    Public Class OAuth2Client
        Private Shared ReadOnly issuedRefreshTokens As New HashSet(Of String)
        Private ReadOnly _clientId As String
        Private ReadOnly _redirectUri As String

        Public Sub New(clientId As String, clientSecret As String, redirectUri As String, environment As String)
            _clientId = clientId
            _redirectUri = redirectUri
        End Sub

        ''' <summary>The sign-in address; the .invalid host is never reached.</summary>
        Public Function GetAuthorizationURL(scopes As List(Of OidcScopes)) As String
            Return "https://signin.invalid/authorize?client_id=" & Uri.EscapeDataString(_clientId) &
                "&response_type=code&scope=" & Uri.EscapeDataString(String.Join(" ", scopes)) &
                "&redirect_uri=" & Uri.EscapeDataString(_redirectUri) & "&state=" & Guid.NewGuid().ToString("N")
        End Function

        ''' <summary>An empty code gets an answer without tokens, as a refused code does.</summary>
        Public Function GetBearerTokenAsync(code As String) As Task(Of TokenResponse)
            If String.IsNullOrEmpty(code) Then Return Task.FromResult(New TokenResponse)
            Return Task.FromResult(NewTokens())
        End Function

        Public Function RefreshTokenAsync(refreshToken As String) As Task(Of TokenResponse)
            SyncLock issuedRefreshTokens
                If refreshToken Is Nothing OrElse Not issuedRefreshTokens.Remove(refreshToken) Then
                    Return Task.FromResult(New TokenResponse With {.IsError = True, .Error = "invalid_grant"})
                End If
            End SyncLock
            Return Task.FromResult(NewTokens())
        End Function

        Private Shared Function NewTokens() As TokenResponse
            Dim tokens As New TokenResponse With {.AccessToken = Guid.NewGuid().ToString("N"), .RefreshToken = Guid.NewGuid().ToString("N")}
            SyncLock issuedRefreshTokens
                issuedRefreshTokens.Add(tokens.RefreshToken)
            End SyncLock
            Return tokens
        End Function
    End Class

End Namespace
