''' <summary>
''' Flat record for one ledger transaction line, keeping every value, even date, amount and balance,
''' as text.
''' </summary>
Public Class GeneralLedgerData
    Public LedgerId As String
    Public TxnDate As String
    Public TxnType As String
    Public ReferenceNumber As String
    Public Name As String
    Public Memo As String
    Public Split As String
    Public Amount As String
    Public Bal As String
    Public ClassName As String
    Public DepartmentName As String
End Class
