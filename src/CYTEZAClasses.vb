''' <summary>
''' Plain public-field record classes with no behaviour except getcurrentid, which returns Rowpk; no
''' class refers to another, so they relate only through shared string keys such as Rowpk,
''' RowPkParent, Sourcepk and Standardpk.
''' </summary>
Public Class CYTEZAStructure

    Public rowcount As Integer
    Public RowPkParent As String
    Public Sourcepk As String
    Public Rowpk As String
    Public Description As String
    ''' <summary>
    ''' Returns Rowpk as it stands, so the result is Nothing until Rowpk is set, and rowcount plays
    ''' no part.
    ''' </summary>
    Public Function getcurrentid() As String
        Return Rowpk
    End Function

End Class

''' <summary>
''' Shares RowPkParent, Sourcepk and Rowpk with CYTEZAStructure and adds Standardpk, which
''' CYTEZARollupDef also carries.
''' </summary>
Public Class vCYTEZAMappings
    Public RowPkParent As String
    Public Sourcepk As String
    Public Rowpk As String
    Public Standardpk As String
    Public Description As String
    Public ActiveFlag As Boolean
    Public StandardName As String
    Public ModelFilter As String
    Public isOrphaned As Boolean
    Public AcctType As String
    Public AcctBalance As Decimal
End Class
''' <summary>
''' Holds exactly three Standard_Rollup fields, so any further level would need another field.
''' </summary>
Public Class CYTEZARollupDef
    Public ModelId As String
    Public ModelName As String
    Public Standardpk As String
    Public StandardName As String
    Public ModelFilter As String
    Public Standard_Rollup_1 As String
    Public Standard_Rollup_2 As String
    Public Standard_Rollup_3 As String
    Public ActiveFlag As Boolean
End Class
Public Class vCYTEZARollupDefUser
    Public ModelName As String
    Public RowPkParent As String
    Public Rowpk As String
    Public Description As String
    ''' <summary>
    ''' Level is a String, so comparing levels as text puts "10" before "2".
    ''' </summary>
    Public Level As String

End Class
Public Class CYTEZAMappingSource
    Public Sourcepk As String
    Public Rowpk As String
    Public RowPkParent As String
    Public Description As String
    Public ModelFilter As String
    Public ActiveFlag As Boolean
End Class
Public Class CYTEZAPointer
    Public ModelName As String
    ''' <summary>
    ''' ModelVersion is the only numeric field in this class.
    ''' </summary>
    Public ModelVersion As Integer
    Public ModelSourceType As String
    Public SourceName As String
    Public SourceType As String
    Public SQLSourceName As String
    Public Sourcepk As String
End Class
Public Class CYTEZARollupMappings
    ''' <summary>
    ''' id is an Integer, while rowPk and rowPKParent stay strings like the keys in the other
    ''' classes.
    ''' </summary>
    Public id As Integer
    Public rowPKParent As String
    Public rowPk As String
    Public Description As String
    Public ModelFilter As String
    Public AcctType As String
    ''' <summary>
    ''' AcctBalance is a String here but a Decimal in vCYTEZAMappings, so copying a balance between the
    ''' two needs an explicit conversion.
    ''' </summary>
    Public AcctBalance As String
    Public isModel As Boolean
    Public isUpdateable As Boolean
End Class
