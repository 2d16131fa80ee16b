''' <summary>
''' Plain record holding one customer's company contact details, partner link, role and module.
''' </summary>
Public Class Customer
    Public PartnerID As Integer
    Public CustomerID As Integer
    Public CompanyName As String
    Public CompanyContact As String
    Public CompanyEmail As String
    Public PartnerName As String
    Public Role As String
    Public ModuleID As String
End Class
