' Stand-in for the VistaDB embedded database engine (written from the program's calls):
' one database = one SQLite file, run through Mono.Data.Sqlite after the T-SQL translation.
' Shared by the VistaDB provider stand-in and the SQL Server stand-in.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace VistaDB.Sql

    ''' <summary>
    ''' Runs T-SQL against a single SQLite file. ExecuteBatch splits the text at GO lines, and
    ''' TSqlTranslator parses each part into nodes. ExecNodes and ExecStatement then either handle a
    ''' statement themselves (variables, transactions, DDL, procedures) or translate it to SQLite
    ''' SQL and run it through RunDml and ReadResult. Variables and SET NOCOUNT live in an ExecScope
    ''' for each call, while the transaction count and SET FMTONLY live on the database object.
    ''' Procedures are stored as source text in the __vdb_procs table and parsed again on every
    ''' call, and triggers rebuilt after each CREATE or ALTER TABLE coerce stored values. SQLite
    ''' errors are rethrown as SqlEngineException carrying SQL Server error numbers.
    ''' </summary>
    Public Class SqlStatementResult
        ''' <summary>Nothing when the statement returned no result set.</summary>
        Public Columns As List(Of SqlResultColumn)
        Public Rows As List(Of Object())
        ''' <summary>Rows changed by INSERT/UPDATE/DELETE; -1 for SELECT, DDL, or under SET NOCOUNT ON.</summary>
        Public RecordsAffected As Integer = -1
    End Class

    Public Class SqlResultColumn
        Public Name As String
        Public SqlType As String
        Public Size As Integer = -1
        Public Precision As Integer
        Public Scale As Integer
        Public AllowNull As Boolean = True
        Public IsIdentity As Boolean
    End Class

    Public Class SqlEngineException
        Inherits Exception
        Private ReadOnly mNumber As Integer

        Public Sub New(ByVal strMessage As String, ByVal iNumber As Integer)
            MyBase.New(strMessage)
            mNumber = iNumber
        End Sub

        ''' <summary>SQL Server numbers: 2627 duplicate key, 208 invalid object, 207 invalid column, 102 syntax, 50000 other.</summary>
        Public ReadOnly Property Number As Integer
            Get
                Return mNumber
            End Get
        End Property
    End Class

    ''' <summary>Variables and SET options of one batch or procedure call.</summary>
    Friend Class ExecScope
        Public Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Types As New Dictionary(Of String, SqlTypeInfo)(StringComparer.OrdinalIgnoreCase)
        Public NoCount As Boolean
        Public Returned As Boolean
    End Class

    Public Class SqlEngineDatabase
        Implements IDisposable

        Private ReadOnly mPath As String
        Private mConn As SqliteConnection
        Private mTranCount As Integer
        Private mFmtOnly As Boolean
        Private Shared ReadOnly DefaultArg As New Object

        ''' <summary>Opens (creating if absent) the SQLite file at strPath.</summary>
        Public Sub New(ByVal strPath As String)
            Me.New(strPath, False)
        End Sub

        ''' <summary>With bFailIfMissing a missing file is an error instead of a new empty database.</summary>
        Public Sub New(ByVal strPath As String, ByVal bFailIfMissing As Boolean)
            SqlFunctions.Register()
            mPath = strPath.Replace("\", "/")
            If bFailIfMissing AndAlso Not File.Exists(mPath) Then Throw New SqlEngineException("Cannot open database file '" & mPath & "'.", 4060)
            Dim sb As New SqliteConnectionStringBuilder With {.DataSource = mPath, .Version = 3, .DefaultTimeout = 10, .SyncMode = SynchronizationModes.Off}
            mConn = New SqliteConnection(sb.ConnectionString)
            Try
                mConn.Open()
                ' SQLite 3.40's Bloom filters on automatic indexes tell strings apart by length, which
                ' breaks the trailing-blank-insensitive collation in joins.
                RunSql("PRAGMA automatic_index = OFF")
            Catch ex As SqliteException
                Throw MapError(ex)
            End Try
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return mPath
            End Get
        End Property

        Public ReadOnly Property Connection As SqliteConnection
            Get
                Return mConn
            End Get
        End Property

        Public ReadOnly Property InTransaction As Boolean
            Get
                Return mTranCount > 0
            End Get
        End Property

        '------------------------------------------------------------------ public entry points

        ''' <summary>Runs a T-SQL batch; parameters by name with or without "@".</summary>
        Public Function ExecuteBatch(ByVal strSql As String, Optional ByVal params As IDictionary(Of String, Object) = Nothing) As List(Of SqlStatementResult)
            ' Each call gets a new scope, so variables and SET NOCOUNT start fresh every time,
            ' unlike SQL Server, where SET NOCOUNT lasts for the whole session.
            Dim scope As New ExecScope
            If params IsNot Nothing Then
                For Each kv As KeyValuePair(Of String, Object) In params
                    scope.Vars("@" & kv.Key.TrimStart("@"c)) = SqlValue.ToSqlite(kv.Value)
                Next
            End If
            Dim results As New List(Of SqlStatementResult)
            ' The same scope is kept across all GO parts, so a variable declared before GO still
            ' holds its value after it, unlike SQL Server, where each batch starts with no
            ' variables.
            For Each strPart As String In Regex.Split(strSql, "^[ \t]*GO[ \t]*;?[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                ExecNodes(TSqlTranslator.Parse(TSqlTranslator.Tokenize(strPart)), scope, results)
                scope.Returned = False
            Next
            Return results
        End Function

        ''' <summary>Runs a stored procedure created earlier by CREATE PROCEDURE in this database.</summary>
        Public Function ExecuteProcedure(ByVal strName As String, ByVal params As IDictionary(Of String, Object)) As List(Of SqlStatementResult)
            Dim args As New List(Of KeyValuePair(Of String, Object))
            If params IsNot Nothing Then
                For Each kv As KeyValuePair(Of String, Object) In params
                    args.Add(New KeyValuePair(Of String, Object)("@" & kv.Key.TrimStart("@"c), SqlValue.ToSqlite(kv.Value)))
                Next
            End If
            Dim results As New List(Of SqlStatementResult)
            RunProc(LastName(strName), args, New ExecScope, results)
            Return results
        End Function

        ''' <summary>Declared columns in order; Nothing if there is no such table.</summary>
        Public Function TableColumns(ByVal strTable As String) As List(Of SqlResultColumn)
            Dim cols As New List(Of SqlResultColumn)
            For Each r As Object() In Query("PRAGMA table_info(" & Quote(LastName(strTable)) & ")")
                Dim ti As SqlTypeInfo = If(SqlTypeInfo.Parse(CStr(r(2))), SqlTypeInfo.Parse("nvarchar"))
                cols.Add(New SqlResultColumn With {.Name = CStr(r(1)), .SqlType = ti.Base, .Size = ti.Size, .Precision = ti.Precision,
                         .Scale = ti.Scale, .AllowNull = CLng(r(3)) = 0, .IsIdentity = ti.IsIdentity})
            Next
            Return If(cols.Count = 0, Nothing, cols)
        End Function

        ''' <summary>Bulk insert; values are coerced by the declared column types. Returns the row count.</summary>
        Public Function InsertRows(ByVal strTable As String, ByVal columnNames As IList(Of String), ByVal rows As IEnumerable(Of Object())) As Integer
            Dim cols As List(Of Object()) = Query("PRAGMA table_info(" & Quote(LastName(strTable)) & ")")
            If cols.Count = 0 Then Throw New SqlEngineException("Invalid object name '" & strTable & "'.", 208)
            Dim types As New List(Of SqlTypeInfo)
            For Each c As String In columnNames
                Dim col As Object() = cols.FirstOrDefault(Function(x) String.Equals(CStr(x(1)), c, StringComparison.OrdinalIgnoreCase))
                If col Is Nothing Then Throw New SqlEngineException("Invalid column name '" & c & "'.", 207)
                types.Add(If(SqlTypeInfo.Parse(CStr(col(2))), SqlTypeInfo.Parse("nvarchar")))
            Next
            Dim cmd As SqliteCommand = mConn.CreateCommand()
            cmd.CommandText = "INSERT INTO " & Quote(LastName(strTable)) & " (" & String.Join(", ", columnNames.Select(Function(c) Quote(c))) &
                ") VALUES (" & String.Join(", ", Enumerable.Range(0, columnNames.Count).Select(Function(k) "@p" & k)) & ")"
            Dim bOwn As Boolean = Not InTransaction
            If bOwn Then BeginTransaction()
            Dim n As Integer = 0
            Try
                For Each row As Object() In rows
                    cmd.Parameters.Clear()
                    For k As Integer = 0 To columnNames.Count - 1
                        cmd.Parameters.Add(New SqliteParameter("@p" & k, SqlValue.ConvertTo(row(k), types(k))))
                    Next
                    cmd.ExecuteNonQuery()
                    n += 1
                Next
                If bOwn Then CommitTransaction()
            Catch ex As Exception
                If bOwn Then RollbackTransaction()
                If TypeOf ex Is SqliteException Then Throw MapError(CType(ex, SqliteException))
                Throw
            End Try
            Return n
        End Function

        Public Sub BeginTransaction()
            If mTranCount = 0 Then RunSql("BEGIN")
            mTranCount += 1
        End Sub

        Public Sub CommitTransaction()
            If mTranCount = 0 Then Throw New SqlEngineException("The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3902)
            mTranCount -= 1
            If mTranCount = 0 Then RunSql("COMMIT")
        End Sub

        Public Sub RollbackTransaction()
            If mTranCount = 0 Then Throw New SqlEngineException("The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3903)
            mTranCount = 0
            RunSql("ROLLBACK")
        End Sub

        Public Sub Close()
            If mConn Is Nothing Then Return
            If mTranCount > 0 Then RollbackTransaction()
            mConn.Close()
            mConn.Dispose()
            mConn = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        '------------------------------------------------------------------ execution

        Private Sub ExecNodes(ByVal nodes As List(Of SqlNode), ByVal scope As ExecScope, ByVal results As List(Of SqlStatementResult))
            For Each node As SqlNode In nodes
                If scope.Returned Then Return
                Select Case node.Kind
                    Case "BLOCK"
                        ExecNodes(node.Body, scope, results)
                    Case "IF"
                        Dim cond As List(Of Tok) = TSqlTranslator.Tokenize("SELECT CASE WHEN")
                        cond.AddRange(node.Toks)
                        cond.AddRange(TSqlTranslator.Tokenize("THEN 1 ELSE 0 END"))
                        If CLng(EvalSelect(cond, scope)) = 1 Then
                            ExecNodes(node.Body, scope, results)
                        ElseIf node.ElseBody IsNot Nothing Then
                            ExecNodes(node.ElseBody, scope, results)
                        End If
                    Case "PROC"
                        CreateProcedure(node.Toks)
                    Case Else
                        Try
                            ExecStatement(node.Toks, scope, results)
                        Catch ex As SqliteException
                            Throw MapError(ex)
                        End Try
                End Select
            Next
        End Sub

        Private Sub ExecStatement(ByVal toks As List(Of Tok), ByVal scope As ExecScope, ByVal results As List(Of SqlStatementResult))
            Select Case toks(0).U
                Case "SET"
                    ' SET options other than NOCOUNT and FMTONLY, such as IDENTITY_INSERT or
                    ' ANSI_NULLS, match no branch and are silently ignored, whereas SQL Server
                    ' applies them.
                    If toks.Count > 3 AndAlso toks(1).Kind = TokKind.Var AndAlso toks(2).IsSym("=") Then
                        SetVar(toks(1).Text, EvalSelect(Prepend("SELECT", TSqlTranslator.Part(toks, 3)), scope), scope)
                    ElseIf toks.Count > 2 AndAlso toks(1).IsWord("NOCOUNT") Then
                        scope.NoCount = toks(2).IsWord("ON")
                    ElseIf toks.Count > 2 AndAlso toks(1).IsWord("FMTONLY") Then
                        mFmtOnly = toks(2).IsWord("ON")
                    End If
                Case "DECLARE"
                    For Each d As List(Of Tok) In TSqlTranslator.SplitTop(TSqlTranslator.Part(toks, 1))
                        Dim iEq As Integer = d.FindIndex(Function(t) t.IsSym("="))
                        Dim typeToks As List(Of Tok) = TSqlTranslator.Part(d, If(d(1).IsWord("AS"), 2, 1), If(iEq < 0, d.Count, iEq))
                        scope.Types(d(0).Text) = SqlTypeInfo.Parse(String.Concat(typeToks.Select(Function(t) t.Text)))
                        SetVar(d(0).Text, If(iEq < 0, DBNull.Value, EvalSelect(Prepend("SELECT", TSqlTranslator.Part(d, iEq + 1)), scope)), scope)
                    Next
                Case "EXEC", "EXECUTE"
                    ExecCall(toks, scope, results)
                ' PRINT and USE do nothing here, whereas in SQL Server PRINT sends a message to
                ' the client and USE changes the current database.
                Case "PRINT", "USE"
                ' RETURN only stops execution, and any status value after it is dropped, whereas
                ' SQL Server passes that value to the variable in EXEC @r = proc.
                Case "RETURN"
                    scope.Returned = True
                Case "BEGIN"
                    BeginTransaction()
                Case "COMMIT"
                    CommitTransaction()
                Case "ROLLBACK"
                    RollbackTransaction()
                Case "TRUNCATE"
                    RunSql("DELETE FROM " & Quote(TSqlTranslator.StripDbo(toks)(2).Text))
                    results.Add(New SqlStatementResult)
                Case "CREATE", "ALTER"
                    Dim l As List(Of Tok) = TSqlTranslator.StripDbo(toks)
                    Dim bView As Boolean = l(1).IsWord("VIEW") OrElse (l(1).IsWord("OR") AndAlso l(3).IsWord("VIEW"))
                    If bView Then
                        Dim iView As Integer = l.FindIndex(Function(t) t.IsWord("VIEW"))
                        Dim iAs As Integer = TSqlTranslator.FindTop(l, iView + 2, "AS")
                        Dim strName As String = l(iView + 1).Text
                        If Not l(0).IsWord("CREATE") OrElse l(1).IsWord("OR") Then RunSql("DROP VIEW IF EXISTS " & Quote(strName))
                        RunSql("CREATE VIEW " & Quote(strName) & " AS " & TSqlTranslator.TranslateDml(TSqlTranslator.Part(l, iAs + 1), 0).Sql)
                    ElseIf l(0).IsWord("CREATE") AndAlso l(1).IsWord("TABLE") Then
                        Dim strTable As String = Nothing
                        RunSql(TSqlTranslator.CreateTable(l, strTable))
                        RebuildTriggers(strTable)
                    ElseIf l(0).IsWord("ALTER") AndAlso l(1).IsWord("TABLE") Then
                        AlterTable(l)
                    ElseIf Not (l(0).IsWord("CREATE") AndAlso l(1).IsWord("DATABASE")) Then
                        Throw New SqlEngineException("Incorrect syntax near '" & l(1).Text & "'.", 102)
                    End If
                    results.Add(New SqlStatementResult)
                Case "DROP"
                    Dim l As List(Of Tok) = TSqlTranslator.StripDbo(toks)
                    Dim bIfExists As Boolean = l(2).IsWord("IF")
                    For Each n As List(Of Tok) In TSqlTranslator.SplitTop(TSqlTranslator.Part(l, If(bIfExists, 4, 2)))
                        If l(1).IsWord("PROC", "PROCEDURE") Then
                            RunSql("CREATE TABLE IF NOT EXISTS __vdb_procs (name TEXT PRIMARY KEY COLLATE NOCASE, source TEXT)")
                            ' Dropping a procedure that does not exist is not an error here, even
                            ' without IF EXISTS, whereas SQL Server raises error 3701.
                            RunSql("DELETE FROM __vdb_procs WHERE name = @p", n(0).Text)
                        Else
                            RunSql("DROP " & l(1).U & If(bIfExists, " IF EXISTS ", " ") & Quote(n(0).Text))
                        End If
                    Next
                    results.Add(New SqlStatementResult)
                Case Else
                    If toks.Count > 2 AndAlso toks(0).IsWord("SELECT") AndAlso toks(1).Kind = TokKind.Var AndAlso toks(2).IsSym("=") Then
                        SelectAssign(toks, scope)
                    Else
                        RunDml(toks, scope, results)
                    End If
            End Select
        End Sub

        Private Sub RunDml(ByVal toks As List(Of Tok), ByVal scope As ExecScope, ByVal results As List(Of SqlStatementResult))
            Dim tr As TranslatedSql = TSqlTranslator.TranslateDml(toks, mTranCount)
            If mFmtOnly Then
                If Not tr.IsQuery Then Return
                tr.Sql = "SELECT * FROM (" & tr.Sql & ") LIMIT 0"
            End If
            Using cmd As SqliteCommand = NewCommand(tr, scope)
                If tr.IsQuery Then
                    results.Add(ReadResult(cmd, tr))
                Else
                    Dim n As Integer = cmd.ExecuteNonQuery()
                    results.Add(New SqlStatementResult With {.RecordsAffected = If(scope.NoCount, -1, n)})
                End If
            End Using
        End Sub

        ''' <summary>SELECT @a = x, @b = y … : assigns from the last row.</summary>
        Private Sub SelectAssign(ByVal toks As List(Of Tok), ByVal scope As ExecScope)
            Dim iEnd As Integer = TSqlTranslator.FindTop(toks, 1, "FROM", "WHERE", "GROUP", "ORDER", "HAVING", "UNION")
            Dim sel As New List(Of Tok) From {toks(0)}
            Dim names As New List(Of String)
            For Each item As List(Of Tok) In TSqlTranslator.SplitTop(TSqlTranslator.Part(toks, 1, If(iEnd < 0, toks.Count, iEnd)))
                If sel.Count > 1 Then sel.Add(New Tok(TokKind.Sym, ","))
                names.Add(item(0).Text)
                sel.AddRange(TSqlTranslator.Part(item, 2))
            Next
            If iEnd >= 0 Then sel.AddRange(TSqlTranslator.Part(toks, iEnd))
            Dim tr As TranslatedSql = TSqlTranslator.TranslateDml(sel, mTranCount)
            Using cmd As SqliteCommand = NewCommand(tr, scope)
                Dim r As SqlStatementResult = ReadResult(cmd, tr)
                If r.Rows.Count = 0 Then Return
                For k As Integer = 0 To names.Count - 1
                    SetVar(names(k), r.Rows(r.Rows.Count - 1)(k), scope)
                Next
            End Using
        End Sub

        ''' <summary>First value of a SELECT, as SQLite stores it.</summary>
        Private Function EvalSelect(ByVal toks As List(Of Tok), ByVal scope As ExecScope) As Object
            Dim tr As TranslatedSql = TSqlTranslator.TranslateDml(toks, mTranCount)
            Using cmd As SqliteCommand = NewCommand(tr, scope)
                Dim r As SqlStatementResult = ReadResult(cmd, tr)
                Return If(r.Rows.Count = 0, DBNull.Value, SqlValue.ToSqlite(r.Rows(0)(0)))
            End Using
        End Function

        Private Sub SetVar(ByVal strName As String, ByVal value As Object, ByVal scope As ExecScope)
            Dim ti As SqlTypeInfo = Nothing
            scope.Types.TryGetValue(strName, ti)
            scope.Vars(strName) = If(ti Is Nothing, SqlValue.ToSqlite(value), SqlValue.ConvertTo(value, ti))
        End Sub

        Private Shared Function Prepend(ByVal strWord As String, ByVal l As List(Of Tok)) As List(Of Tok)
            Dim r As New List(Of Tok) From {New Tok(TokKind.Word, strWord)}
            r.AddRange(l)
            Return r
        End Function

        Private Function NewCommand(ByVal tr As TranslatedSql, ByVal scope As ExecScope) As SqliteCommand
            Dim cmd As SqliteCommand = mConn.CreateCommand()
            cmd.CommandText = tr.Sql
            For Each v As String In tr.Vars
                Dim value As Object = Nothing
                If Not scope.Vars.TryGetValue(v, value) Then Throw New SqlEngineException("Must declare the scalar variable """ & v & """.", 137)
                cmd.Parameters.Add(New SqliteParameter(v, value))
            Next
            Return cmd
        End Function

        ''' <summary>Reads a result set, typing each column by its declared type, its CAST, or its values.</summary>
        Private Function ReadResult(ByVal cmd As SqliteCommand, ByVal tr As TranslatedSql) As SqlStatementResult
            Dim res As New SqlStatementResult With {.Columns = New List(Of SqlResultColumn), .Rows = New List(Of Object())}
            Dim types As New List(Of SqlTypeInfo)
            Using rd As SqliteDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim strName As String = rd.GetName(i)
                    Dim ti As SqlTypeInfo = SqlTypeInfo.Parse(rd.GetDataTypeName(i))
                    Dim hint As String = Nothing
                    If ti Is Nothing AndAlso Not tr.HintsByName.TryGetValue(strName, hint) AndAlso tr.HintsByPos IsNot Nothing AndAlso i < tr.HintsByPos.Count Then hint = tr.HintsByPos(i)
                    If hint IsNot Nothing AndAlso hint.StartsWith("sum:") Then hint = SumType(hint.Substring(4))
                    If ti Is Nothing Then ti = SqlTypeInfo.Parse(hint)
                    types.Add(ti)
                    res.Columns.Add(New SqlResultColumn With {.Name = strName})
                Next
                While rd.Read()
                    Dim row(rd.FieldCount - 1) As Object
                    rd.GetValues(row)
                    res.Rows.Add(row)
                End While
            End Using
            For i As Integer = 0 To res.Columns.Count - 1
                Dim k As Integer = i
                If types(i) Is Nothing Then types(i) = SqlTypeInfo.Parse(SqlValue.TypeOfValues(res.Rows.Select(Function(r) r(k))))
                Dim ti As SqlTypeInfo = types(i)
                With res.Columns(i)
                    .SqlType = ti.Base
                    .Size = ti.Size
                    .Precision = ti.Precision
                    .Scale = ti.Scale
                    .IsIdentity = ti.IsIdentity
                End With
                For Each r As Object() In res.Rows
                    r(i) = SqlValue.ToClr(r(i), ti)
                Next
            Next
            Return res
        End Function

        ''' <summary>SUM over "table,….column": decimal(38, s) or money for a decimal column, else the column's type.</summary>
        Private Function SumType(ByVal strTablesColumn As String) As String
            Dim iDot As Integer = strTablesColumn.LastIndexOf("."c)
            For Each strTable As String In strTablesColumn.Substring(0, iDot).Split(","c)
                If strTable = "" Then Continue For
                Dim col As SqlResultColumn = If(TableColumns(strTable), New List(Of SqlResultColumn)).FirstOrDefault(Function(c) String.Equals(c.Name, strTablesColumn.Substring(iDot + 1), StringComparison.OrdinalIgnoreCase))
                If col Is Nothing Then Continue For
                If col.SqlType = "decimal" Then Return "decimal(38," & col.Scale & ")"
                Return If({"dec", "int", "bigint", "float"}.Contains(SqlTypeInfo.Parse(col.SqlType).Kind), col.SqlType, Nothing)
            Next
            Return Nothing
        End Function

        ''' <summary>Rows of an internal SQLite statement, as stored.</summary>
        Private Function Query(ByVal strSql As String) As List(Of Object())
            Dim rows As New List(Of Object())
            Using cmd As SqliteCommand = mConn.CreateCommand()
                cmd.CommandText = strSql
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        Dim row(rd.FieldCount - 1) As Object
                        rd.GetValues(row)
                        rows.Add(row)
                    End While
                End Using
            End Using
            Return rows
        End Function

        Private Sub RunSql(ByVal strSql As String, Optional ByVal strParam As String = Nothing)
            Using cmd As SqliteCommand = mConn.CreateCommand()
                cmd.CommandText = strSql
                If strParam IsNot Nothing Then cmd.Parameters.Add(New SqliteParameter("@p", strParam))
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Quote(ByVal strName As String) As String
            Return "[" & strName.Replace("]", "]]") & "]"
        End Function

        ''' <summary>The last part of a possibly qualified, bracketed name.</summary>
        Private Shared Function LastName(ByVal strName As String) As String
            Return TSqlTranslator.Tokenize(strName).Last(Function(t) Not t.IsSym(".")).Text
        End Function

        '------------------------------------------------------------------ DDL

        Private Sub AlterTable(ByVal l As List(Of Tok))
            Dim strTable As String = l(2).Text
            Dim i As Integer = 3
            If l(i).IsWord("WITH") Then i += 2
            ' ALTER TABLE … ALTER COLUMN returns without changing the table, unlike SQL Server,
            ' which changes the column's definition.
            If l(i).IsWord("ALTER") Then Return
            If Not l(i).IsWord("ADD") Then Throw New SqlEngineException("Incorrect syntax near '" & l(i).Text & "'.", 102)
            For Each d As List(Of Tok) In TSqlTranslator.SplitTop(TSqlTranslator.Part(l, i + 1))
                If d(0).IsWord("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "DEFAULT") Then
                    Dim strKey As String = TSqlTranslator.KeyConstraint(d)
                    If strKey = "" Then Continue For
                    Dim strIndex As String = If(d(0).IsWord("CONSTRAINT"), d(1).Text, strTable & "_key")
                    RunSql("CREATE UNIQUE INDEX " & Quote(strIndex) & " ON " & Quote(strTable) & " " & strKey.Substring(strKey.IndexOf("("c)))
                Else
                    RunSql("ALTER TABLE " & Quote(strTable) & " ADD COLUMN " & TSqlTranslator.ColumnDef(d))
                End If
            Next
            RebuildTriggers(strTable)
        End Sub

        ''' <summary>
        ''' Triggers that store typed values the way SQL Server / VistaDB do: bits as 1/0, dates as
        ''' 'yyyy-MM-dd HH:mm:ss', numbers from text, '' as NULL; identity columns take the rowid.
        ''' </summary>
        Private Sub RebuildTriggers(ByVal strTable As String)
            Dim strIns As String = Quote("__vdb_i_" & strTable), strUpd As String = Quote("__vdb_u_" & strTable)
            RunSql("DROP TRIGGER IF EXISTS " & strIns)
            RunSql("DROP TRIGGER IF EXISTS " & strUpd)
            Dim sets As New List(Of String), tests As New List(Of String), names As New List(Of String)
            Dim strIdentity As String = Nothing
            For Each r As Object() In Query("PRAGMA table_info(" & Quote(strTable) & ")")
                Dim ti As SqlTypeInfo = SqlTypeInfo.Parse(CStr(r(2)))
                If ti Is Nothing Then Continue For
                Dim c As String = Quote(CStr(r(1)))
                If ti.IsIdentity Then
                    strIdentity = c
                ElseIf ti.Kind <> "text" AndAlso ti.Kind <> "bin" Then
                    Dim t As String = "'" & CStr(r(2)).Replace("'", "''") & "'"
                    sets.Add(c & " = vdb_norm(" & t & ", " & c & ")")
                    tests.Add("vdb_needsnorm(" & t & ", NEW." & c & ")")
                    names.Add(c)
                End If
            Next
            Dim strTarget As String = Quote(strTable)
            If sets.Count > 0 Then
                RunSql("CREATE TRIGGER " & strUpd & " AFTER UPDATE OF " & String.Join(", ", names) & " ON " & strTarget & " FOR EACH ROW WHEN " &
                       String.Join(" OR ", tests) & " BEGIN UPDATE " & strTarget & " SET " & String.Join(", ", sets) & " WHERE rowid = NEW.rowid; END")
            End If
            If strIdentity IsNot Nothing Then
                sets.Add(strIdentity & " = coalesce(" & strIdentity & ", NEW.rowid)")
                tests.Add("NEW." & strIdentity & " IS NULL")
            End If
            If sets.Count > 0 Then
                RunSql("CREATE TRIGGER " & strIns & " AFTER INSERT ON " & strTarget & " FOR EACH ROW WHEN " & String.Join(" OR ", tests) &
                       " BEGIN UPDATE " & strTarget & " SET " & String.Join(", ", sets) & " WHERE rowid = NEW.rowid; END")
            End If
        End Sub

        '------------------------------------------------------------------ procedures

        Private Sub CreateProcedure(ByVal toks As List(Of Tok))
            Dim l As List(Of Tok) = TSqlTranslator.StripDbo(toks)
            Dim iProc As Integer = l.FindIndex(Function(t) t.IsWord("PROC", "PROCEDURE"))
            RunSql("CREATE TABLE IF NOT EXISTS __vdb_procs (name TEXT PRIMARY KEY COLLATE NOCASE, source TEXT)")
            Using cmd As SqliteCommand = mConn.CreateCommand()
                ' INSERT OR REPLACE lets CREATE PROCEDURE silently overwrite an existing procedure
                ' of the same name, where SQL Server fails with error 2714.
                cmd.CommandText = "INSERT OR REPLACE INTO __vdb_procs (name, source) VALUES (@n, @s)"
                cmd.Parameters.Add(New SqliteParameter("@n", l(iProc + 1).Text))
                cmd.Parameters.Add(New SqliteParameter("@s", TSqlTranslator.Emit(l)))
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>EXEC [@r =] proc value, … | @p = value, …</summary>
        Private Sub ExecCall(ByVal toks As List(Of Tok), ByVal scope As ExecScope, ByVal results As List(Of SqlStatementResult))
            Dim i As Integer = 1
            ' The return-status variable in EXEC @r = proc is skipped here and is never assigned.
            If toks(i).Kind = TokKind.Var AndAlso toks(i + 1).IsSym("=") Then i += 2
            While toks(i).IsSym(".")
                i += 1
            End While
            Dim strName As String = toks(i).Text
            i += 1
            While i + 1 < toks.Count AndAlso toks(i).IsSym(".")
                strName = toks(i + 1).Text
                i += 2
            End While
            Dim args As New List(Of KeyValuePair(Of String, Object))
            If i < toks.Count Then
                For Each a As List(Of Tok) In TSqlTranslator.SplitTop(TSqlTranslator.Part(toks, i))
                    Dim strArg As String = Nothing
                    If a.Count > 2 AndAlso a(0).Kind = TokKind.Var AndAlso a(1).IsSym("=") Then
                        strArg = a(0).Text
                        a = TSqlTranslator.Part(a, 2)
                    End If
                    ' The OUTPUT keyword is dropped from the argument, and RunProc writes no value
                    ' back to the caller's variable, unlike SQL Server output parameters.
                    If a.Count > 1 AndAlso a(a.Count - 1).IsWord("OUTPUT", "OUT") Then a = TSqlTranslator.Part(a, 0, a.Count - 1)
                    Dim value As Object
                    If a.Count = 1 AndAlso a(0).IsWord("DEFAULT") Then
                        value = DefaultArg
                    ElseIf a.Count = 1 AndAlso a(0).Kind = TokKind.Word AndAlso Not a(0).IsWord("NULL") Then
                        value = a(0).Text
                    Else
                        value = EvalSelect(Prepend("SELECT", a), scope)
                    End If
                    args.Add(New KeyValuePair(Of String, Object)(strArg, value))
                Next
            End If
            If strName.Equals("sp_tablecollations_100", StringComparison.OrdinalIgnoreCase) Then
                ' Asked by SqlBulkCopy before it sends rows: one row per column, collation name in column 3.
                Dim res As New SqlStatementResult With {.Rows = New List(Of Object()), .Columns = New List(Of SqlResultColumn) From {
                    New SqlResultColumn With {.Name = "colid", .SqlType = "int"}, New SqlResultColumn With {.Name = "name", .SqlType = "nvarchar", .Size = 128},
                    New SqlResultColumn With {.Name = "tds_collation", .SqlType = "varbinary", .Size = 5}, New SqlResultColumn With {.Name = "collation_name", .SqlType = "nvarchar", .Size = 128}}}
                Dim cols As List(Of SqlResultColumn) = If(TableColumns(CStr(args(0).Value)), New List(Of SqlResultColumn))
                For k As Integer = 0 To cols.Count - 1
                    Dim bText As Boolean = SqlTypeInfo.Parse(cols(k).SqlType).Kind = "text"
                    ' Every text column gets the same fixed collation bytes and name, rather than
                    ' a collation read from the table.
                    res.Rows.Add(New Object() {k + 1, cols(k).Name, If(bText, CObj(New Byte() {9, 4, 208, 0, 52}), DBNull.Value), If(bText, CObj("SQL_Latin1_General_CP1_CI_AS"), DBNull.Value)})
                Next
                results.Add(res)
                Return
            End If
            RunProc(strName, args, scope, results)
        End Sub

        Private Sub RunProc(ByVal strName As String, ByVal args As List(Of KeyValuePair(Of String, Object)), ByVal caller As ExecScope, ByVal results As List(Of SqlStatementResult))
            Dim o As Object = Nothing
            If CLng(Query("SELECT count(*) FROM sqlite_master WHERE name = '__vdb_procs'")(0)(0)) > 0 Then
                Using cmd As SqliteCommand = mConn.CreateCommand()
                    cmd.CommandText = "SELECT source FROM __vdb_procs WHERE name = @n"
                    cmd.Parameters.Add(New SqliteParameter("@n", strName))
                    o = cmd.ExecuteScalar()
                End Using
            End If
            If SqlValue.IsNull(o) Then Throw New SqlEngineException("Could not find stored procedure '" & strName & "'.", 2812)
            Dim l As List(Of Tok) = TSqlTranslator.Tokenize(CStr(o))
            Dim iProc As Integer = l.FindIndex(Function(t) t.IsWord("PROC", "PROCEDURE"))
            Dim iAs As Integer = TSqlTranslator.FindTop(l, iProc + 2, "AS")
            Dim decl As List(Of Tok) = TSqlTranslator.Part(l, iProc + 2, iAs)
            If decl.Count > 0 AndAlso decl(0).IsSym("(") AndAlso TSqlTranslator.FindClose(decl, 0) = decl.Count - 1 Then decl = TSqlTranslator.Part(decl, 1, decl.Count - 1)
            Dim scope As New ExecScope With {.NoCount = caller.NoCount}
            Dim iPos As Integer = 0
            For Each p As List(Of Tok) In TSqlTranslator.SplitTop(decl)
                If p.Count = 0 Then Continue For
                Dim strParam As String = p(0).Text
                Dim iEq As Integer = p.FindIndex(Function(t) t.IsSym("="))
                Dim iTypeEnd As Integer = If(iEq >= 0, iEq, p.FindIndex(Function(t) t.IsWord("OUTPUT", "OUT", "READONLY", "VARYING")))
                Dim typeToks As List(Of Tok) = TSqlTranslator.Part(p, If(p(1).IsWord("AS"), 2, 1), If(iTypeEnd < 0, p.Count, iTypeEnd))
                scope.Types(strParam) = SqlTypeInfo.Parse(String.Concat(typeToks.Select(Function(t) t.Text)))
                Dim value As Object = DefaultArg
                ' A named argument that matches no declared parameter, or a positional argument
                ' beyond the declared list, is silently ignored, whereas SQL Server rejects both
                ' with an error.
                Dim found = args.Where(Function(a) String.Equals(a.Key, strParam, StringComparison.OrdinalIgnoreCase)).ToList()
                If found.Count > 0 Then
                    value = found(0).Value
                ElseIf iPos < args.Count AndAlso args(iPos).Key Is Nothing Then
                    value = args(iPos).Value
                End If
                iPos += 1
                If value Is DefaultArg Then
                    If iEq < 0 Then Throw New SqlEngineException("Procedure or function '" & strName & "' expects parameter '" & strParam & "', which was not supplied.", 201)
                    Dim defToks As List(Of Tok) = TSqlTranslator.Part(p, iEq + 1)
                    If defToks.Count > 1 AndAlso defToks(defToks.Count - 1).IsWord("OUTPUT", "OUT", "READONLY") Then defToks.RemoveAt(defToks.Count - 1)
                    value = EvalSelect(Prepend("SELECT", defToks), scope)
                End If
                SetVar(strParam, value, scope)
            Next
            ExecNodes(TSqlTranslator.Parse(TSqlTranslator.Part(l, iAs + 1)), scope, results)
        End Sub

        '------------------------------------------------------------------ errors

        ''' <summary>SQLite's error as the SQL Server error the callers expect.</summary>
        Friend Shared Function MapError(ByVal ex As SqliteException) As SqlEngineException
            Dim strDetail As String = ex.Message.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Last().Trim()
            Dim m As Match = Regex.Match(strDetail, "^\[(\d+)\] (.*)$")
            If m.Success Then Return New SqlEngineException(m.Groups(2).Value, CInt(m.Groups(1).Value))
            m = Regex.Match(strDetail, "(UNIQUE|PRIMARY KEY) constraint failed: ([^.,\s]+)")
            If m.Success OrElse strDetail.Contains("is not unique") Then
                Return New SqlEngineException("Violation of PRIMARY KEY or UNIQUE constraint. Cannot insert duplicate key in object 'dbo." & m.Groups(2).Value & "'. " & strDetail, 2627)
            End If
            m = Regex.Match(strDetail, "no such (table|column): (.*)$")
            If m.Success Then
                If m.Groups(1).Value = "table" Then Return New SqlEngineException("Invalid object name '" & m.Groups(2).Value & "'.", 208)
                Return New SqlEngineException("Invalid column name '" & m.Groups(2).Value & "'.", 207)
            End If
            If strDetail.Contains("already exists") Then Return New SqlEngineException("There is already an object named in the database: " & strDetail, 2714)
            If strDetail.Contains("NOT NULL constraint failed") Then Return New SqlEngineException("Cannot insert the value NULL into column: " & strDetail, 515)
            If strDetail.Contains("syntax error") Then Return New SqlEngineException("Incorrect syntax: " & strDetail, 102)
            ' Any SQLite error not matched above gets 50000, the number SQL Server uses for
            ' user-raised RAISERROR messages.
            Return New SqlEngineException(strDetail, 50000)
        End Function

    End Class

End Namespace
