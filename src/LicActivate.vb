''' <summary>
''' Plain container of five public String fields with no logic, each Nothing until assigned.
''' </summary>
Public Class LicActivate
    Public licGuid As String
    Public Moduleid As String
    Public ActivationCode As String
    Public CustomerId As String
    Public GuidType As String
End Class
