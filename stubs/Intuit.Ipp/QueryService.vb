' Stand-in for the QuickBooks Online SDK's query service (Intuit.Ipp.QueryFilter): runs the program's
' queries on the company file (see CompanyFile.vb) instead of the service.
Namespace Intuit.Ipp.QueryFilter

    Public Class QueryService(Of T)
        Private Shared ReadOnly rxQuery As New Regex(
            "^\s*SELECT\s+(?:(?<count>COUNT\(\s*\*\s*\))|\*)\s+FROM\s+(?<entity>\w+)" &
            "(?:\s+WHERE\s+Active\s+IN\s*\((?<active>[^)]*)\))?" &
            "(?:\s+STARTPOSITION\s+(?<start>\d+))?(?:\s+MAXRESULTS\s+(?<max>\d+))?\s*$",
            RegexOptions.IgnoreCase)
        Private ReadOnly _context As ServiceContext

        Public Sub New(context As ServiceContext)
            _context = context
        End Sub

        ''' <summary>
        ''' Answers SELECT * or SELECT COUNT(*) FROM Account | CompanyInfo | Preferences, with an optional
        ''' WHERE Active IN (true, false) and 1-based StartPosition / MaxResults (default 1 and 100).
        ''' Without an Active filter only active accounts are listed. COUNT(*) answers with that many
        ''' new T, so the collection's Count is the count.
        ''' </summary>
        Public Function ExecuteIdsQuery(query As String) As ReadOnlyCollection(Of T)
            Dim m = rxQuery.Match(query)
            If Not m.Success Then Throw New ArgumentException("400 Bad Request: unsupported query '" & query & "'")
            Dim lCompany = CompanyFile.Open(_context)

            Dim entities As IEnumerable(Of Object)
            Select Case m.Groups("entity").Value.ToLowerInvariant()
                Case "account"
                    Dim activeValues = {True}
                    If m.Groups("active").Success Then
                        activeValues = m.Groups("active").Value.Split(","c).Select(Function(v) Boolean.Parse(v.Trim())).ToArray()
                    End If
                    entities = lCompany.Accounts.Where(Function(a) activeValues.Contains(a.Active))
                Case "companyinfo"
                    entities = {lCompany.Info}
                Case "preferences"
                    entities = {lCompany.Prefs}
                Case Else
                    Throw New ArgumentException("400 Bad Request: unsupported entity '" & m.Groups("entity").Value & "'")
            End Select

            If m.Groups("count").Success Then
                Return New ReadOnlyCollection(Of T)(entities.Select(Function(e) Activator.CreateInstance(Of T)()).ToList())
            End If
            Dim startPosition = If(m.Groups("start").Success, CInt(m.Groups("start").Value), 1)
            Dim maxResults = If(m.Groups("max").Success, CInt(m.Groups("max").Value), 100)
            Return New ReadOnlyCollection(Of T)(entities.Skip(startPosition - 1).Take(maxResults).Cast(Of T)().ToList())
        End Function
    End Class

End Namespace
