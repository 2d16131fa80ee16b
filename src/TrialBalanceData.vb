''' <summary>
''' One trial balance entry: a numeric Id with name and amount as text.
''' </summary>
Public Class TrialBalanceData
    Public Id As Integer
    Public ValueName As String
    Public ValueAmount As String
End Class
