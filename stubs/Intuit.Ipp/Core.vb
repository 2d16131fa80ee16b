' Stand-in for the QuickBooks Online SDK's service context (Intuit.Ipp.Core): it carries the realm and
' the access token of a request; the configured base URL and minor version are kept but no call is
' made (see CompanyFile.vb).
Namespace Intuit.Ipp.Core

    Public Enum IntuitServicesType
        QBO
    End Enum

    Public Class ServiceContext
        Public ReadOnly Property RealmId As String
        Public ReadOnly Property IppConfiguration As New IppConfiguration
        Friend ReadOnly Property RequestValidator As OAuth2RequestValidator

        Public Sub New(realmId As String, serviceType As IntuitServicesType, requestValidator As OAuth2RequestValidator)
            Me.RealmId = realmId
            Me.RequestValidator = requestValidator
        End Sub
    End Class

    Public Class IppConfiguration
        Public ReadOnly Property BaseUrl As New BaseUrl
        Public ReadOnly Property MinorVersion As New MinorVersion
    End Class

    Public Class BaseUrl
        Public Property Qbo As String
    End Class

    Public Class MinorVersion
        Public Property Qbo As String
    End Class

End Namespace
