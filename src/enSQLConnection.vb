''' <summary>
''' Results of verifySQLConnection.
''' </summary>
Public Enum enSQLConnection
    Successful = 0
End Enum
