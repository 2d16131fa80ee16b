' Object tree describing a tabular report: a Report carries a Header with period and basis
' settings, column definitions, and Rows whose cells are ColData value and id pairs.
Namespace TrialBalanceReport
Public Class Header
    Public Property ReportName As String
    ''' <summary>
    ''' Brackets let the keyword Option serve as both this property's name and its type.
    ''' </summary>
    Public Property [Option] As [Option]()
    Public Property DateMacro As String
    Public Property ReportBasis As String
    Public Property StartPeriod As String
    Public Property Currency As String
    Public Property EndPeriod As String
    Public Property Time As DateTime
End Class
Public Class Summary
    Public Property ColData As ColData()
End Class
Public Class Row
    Public Property ColData As ColData()
    Public Property group As String
    Public Property type As String
    ''' <summary>
    ''' A Row can carry its own ColData cells and also a Summary holding a separate set of cells.
    ''' </summary>
    Public Property Summary As Summary
End Class
Public Class Rows
    Public Property Row As Row()
End Class
Public Class Column
    Public Property ColType As String
    Public Property ColTitle As String
End Class
Public Class Columns
    Public Property Column As Column()
End Class
Public Class Report
    Public Property Header As Header
    Public Property Rows As Rows
    Public Property Columns As Columns
End Class
Public Class ColData
    Public Property value As String
    Public Property id As String
End Class
Public Class [Option]
    Public Property Name As String
    Public Property Value As String
End Class
End Namespace
