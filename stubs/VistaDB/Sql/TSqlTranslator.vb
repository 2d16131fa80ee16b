' Stand-in for the VistaDB embedded database engine (written from the program's calls):
' splits a T-SQL batch into statements and translates each onto SQLite.
Imports System.Text

Namespace VistaDB.Sql

    Friend Enum TokKind
        Word
        Ident
        Str
        Num
        Var
        Sym
        Raw
    End Enum

    Friend Class Tok
        Public Kind As TokKind
        Public Text As String
        ''' <summary>A string literal or variable that carries the text collation in the SQLite statement.</summary>
        Public Collate As Boolean

        Public Sub New(ByVal eKind As TokKind, ByVal strText As String)
            Kind = eKind
            Text = strText
        End Sub

        Public ReadOnly Property U As String
            Get
                Return Text.ToUpperInvariant()
            End Get
        End Property

        Public Function IsWord(ParamArray words() As String) As Boolean
            Return Kind = TokKind.Word AndAlso words.Contains(U)
        End Function

        Public Function IsSym(ByVal s As String) As Boolean
            Return Kind = TokKind.Sym AndAlso Text = s
        End Function

        ''' <summary>A bare or bracketed name.</summary>
        Public ReadOnly Property IsName As Boolean
            Get
                Return Kind = TokKind.Ident OrElse (Kind = TokKind.Word AndAlso Not TSqlTranslator.Keywords.Contains(U))
            End Get
        End Property

        Public Function Sql() As String
            Select Case Kind
                Case TokKind.Ident : Return "[" & Text.Replace("]", "]]") & "]"
                Case TokKind.Str : Return "'" & Text.Replace("'", "''") & "'" & If(Collate, " COLLATE VDBTEXT", "")
                Case TokKind.Var : Return Text & If(Collate, " COLLATE VDBTEXT", "")
                Case Else : Return Text
            End Select
        End Function
    End Class

    ''' <summary>A statement (STMT), a BEGIN…END block (BLOCK), an IF, or a CREATE PROCEDURE (PROC).</summary>
    Friend Class SqlNode
        Public Kind As String
        Public Toks As List(Of Tok)
        Public Body As List(Of SqlNode)
        Public ElseBody As List(Of SqlNode)
    End Class

    ''' <summary>One statement as SQLite text, with the variables it uses and the declared types of its CAST/CONVERT columns.</summary>
    Friend Class TranslatedSql
        Public Sql As String
        Public IsQuery As Boolean
        Public Vars As New List(Of String)
        Public HintsByName As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public HintsByPos As New List(Of String)
    End Class

    Friend Class FromItem
        Public Prefix As New List(Of Tok)
        Public Source As New List(Of Tok)
        Public OnCond As List(Of Tok)
        Public Table As String = ""
        Public [Alias] As String = ""
    End Class

    Friend NotInheritable Class TSqlTranslator
        Friend Shared ReadOnly Keywords As New HashSet(Of String)(
            ("SELECT FROM WHERE AND OR NOT ON JOIN INNER LEFT RIGHT FULL OUTER CROSS GROUP ORDER BY HAVING AS UNION ALL EXCEPT " &
             "INTERSECT WHEN THEN ELSE END CASE IS IN LIKE BETWEEN ESCAPE SET VALUES INTO DISTINCT TOP LIMIT ASC DESC EXISTS " &
             "INSERT UPDATE DELETE WITH OVER PARTITION COLLATE OFFSET PERCENT").Split(" "c))

        Private Const ObjFilter As String = "m.name NOT LIKE 'sqlite!_%' ESCAPE '!' AND m.name NOT LIKE '!_!_vdb%' ESCAPE '!'"
        Private Const DbSchemaSql As String = "(SELECT m.rowid AS objectid, m.name COLLATE VDBTEXT AS name, 1 AS typeid, 0 AS foreignReference FROM sqlite_master m WHERE m.type = 'table' AND " & ObjFilter &
            " UNION ALL SELECT m.rowid * 100000 + c.cid + 1, c.name COLLATE VDBTEXT, 3, m.rowid FROM sqlite_master m JOIN pragma_table_info(m.name) c WHERE m.type = 'table' AND " & ObjFilter & ")"
        Private Const SysTablesSql As String = "(SELECT m.name COLLATE VDBTEXT AS name, m.rowid AS object_id, 'U' AS type, 'USER_TABLE' AS type_desc FROM sqlite_master m WHERE m.type = 'table' AND " & ObjFilter & ")"
        Private Const InfoTablesSql As String = "(SELECT '' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE VDBTEXT AS TABLE_NAME, CASE m.type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM sqlite_master m WHERE m.type IN ('table', 'view') AND " & ObjFilter & ")"

        Private mTranCount As Integer

        '------------------------------------------------------------------ tokens

        Public Shared Function Tokenize(ByVal sql As String) As List(Of Tok)
            Dim l As New List(Of Tok)
            Dim i As Integer = 0, n As Integer = sql.Length
            Dim isWordChar As Func(Of Char, Boolean) = Function(ch) Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "#"c OrElse ch = "$"c
            While i < n
                Dim c As Char = sql(i)
                Dim c2 As Char = If(i + 1 < n, sql(i + 1), ChrW(0))
                Dim j As Integer
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "-"c AndAlso c2 = "-"c Then
                    j = sql.IndexOf(vbLf, i)
                    i = If(j < 0, n, j + 1)
                ElseIf c = "/"c AndAlso c2 = "*"c Then
                    j = sql.IndexOf("*/", i + 2)
                    i = If(j < 0, n, j + 2)
                ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso c2 = "'"c) OrElse c = "["c OrElse c = """"c Then
                    ' a string literal ('…', N'…') or a quoted identifier ([…], "…"); a doubled closing quote stands for itself
                    If c = "N"c OrElse c = "n"c Then i += 1 : c = "'"c
                    Dim q As Char = If(c = "["c, "]"c, c)
                    Dim sb As New StringBuilder
                    i += 1
                    While i < n
                        If sql(i) = q Then
                            If i + 1 < n AndAlso sql(i + 1) = q Then
                                sb.Append(q)
                                i += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        sb.Append(sql(i))
                        i += 1
                    End While
                    i += 1
                    l.Add(New Tok(If(c = "'"c, TokKind.Str, TokKind.Ident), sb.ToString()))
                ElseIf c = "@"c Then
                    j = i + 1
                    If j < n AndAlso sql(j) = "@"c Then j += 1
                    While j < n AndAlso isWordChar(sql(j))
                        j += 1
                    End While
                    l.Add(New Tok(TokKind.Var, sql.Substring(i, j - i)))
                    i = j
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(c2)) Then
                    j = i
                    While j < n AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c)
                        j += 1
                    End While
                    If j < n AndAlso (sql(j) = "e"c OrElse sql(j) = "E"c) AndAlso j + 1 < n AndAlso (Char.IsDigit(sql(j + 1)) OrElse ((sql(j + 1) = "+"c OrElse sql(j + 1) = "-"c) AndAlso j + 2 < n AndAlso Char.IsDigit(sql(j + 2)))) Then
                        j += 2
                        While j < n AndAlso Char.IsDigit(sql(j))
                            j += 1
                        End While
                    End If
                    l.Add(New Tok(TokKind.Num, sql.Substring(i, j - i)))
                    i = j
                ElseIf isWordChar(c) Then
                    j = i
                    While j < n AndAlso isWordChar(sql(j))
                        j += 1
                    End While
                    l.Add(New Tok(TokKind.Word, sql.Substring(i, j - i)))
                    i = j
                Else
                    Dim two As String = c & c2
                    If {"<>", "!=", ">=", "<=", "||", "=="}.Contains(two) Then
                        l.Add(New Tok(TokKind.Sym, two))
                        i += 2
                    Else
                        l.Add(New Tok(TokKind.Sym, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return l
        End Function

        ''' <summary>SQL text of the tokens, spaced so that expression columns get names such as "count(*)".</summary>
        Public Shared Function Emit(ByVal toks As IEnumerable(Of Tok)) As String
            Dim sb As New StringBuilder
            Dim prev As Tok = Nothing
            For Each t As Tok In toks
                Dim bTight As Boolean = prev Is Nothing OrElse t.IsSym(")") OrElse t.IsSym(",") OrElse t.IsSym(".") OrElse prev.IsSym("(") OrElse prev.IsSym(".") OrElse
                    (t.IsSym("(") AndAlso (prev.Kind = TokKind.Ident OrElse (prev.Kind = TokKind.Word AndAlso Not Keywords.Contains(prev.U))))
                If Not bTight Then sb.Append(" "c)
                sb.Append(t.Sql())
                prev = t
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Index of the ")" that closes the "(" at i.</summary>
        Public Shared Function FindClose(ByVal l As List(Of Tok), ByVal i As Integer) As Integer
            Return FindMatch(l, i, Function(t) t.IsSym("("), Function(t) t.IsSym(")"), "Incorrect syntax: missing ')'.")
        End Function

        ''' <summary>Index of the END that closes the CASE at i.</summary>
        Private Shared Function FindCaseEnd(ByVal l As List(Of Tok), ByVal i As Integer) As Integer
            Return FindMatch(l, i, Function(t) t.IsWord("CASE"), Function(t) t.IsWord("END"), "Incorrect syntax: CASE without END.")
        End Function

        Private Shared Function FindMatch(ByVal l As List(Of Tok), ByVal i As Integer, ByVal fnOpens As Func(Of Tok, Boolean), ByVal fnCloses As Func(Of Tok, Boolean), ByVal strMissing As String) As Integer
            Dim d As Integer = 0
            For j As Integer = i To l.Count - 1
                If fnOpens(l(j)) Then d += 1
                If fnCloses(l(j)) Then
                    d -= 1
                    If d = 0 Then Return j
                End If
            Next
            Throw New SqlEngineException(strMissing, 102)
        End Function

        ''' <summary>Splits on commas outside parentheses.</summary>
        Public Shared Function SplitTop(ByVal l As List(Of Tok)) As List(Of List(Of Tok))
            Dim parts As New List(Of List(Of Tok)) From {New List(Of Tok)}
            Dim d As Integer = 0
            For Each t As Tok In l
                If t.IsSym("(") Then d += 1
                If t.IsSym(")") Then d -= 1
                If d = 0 AndAlso t.IsSym(",") Then
                    parts.Add(New List(Of Tok))
                Else
                    parts(parts.Count - 1).Add(t)
                End If
            Next
            Return parts
        End Function

        ''' <summary>Index of the first of the words outside parentheses at or after iStart, or -1.</summary>
        Public Shared Function FindTop(ByVal l As List(Of Tok), ByVal iStart As Integer, ParamArray words() As String) As Integer
            Dim d As Integer = 0
            For j As Integer = 0 To l.Count - 1
                If l(j).IsSym("(") Then d += 1
                If l(j).IsSym(")") Then d -= 1
                If j >= iStart AndAlso d = 0 AndAlso l(j).IsWord(words) Then Return j
            Next
            Return -1
        End Function

        Public Shared Function Part(ByVal l As List(Of Tok), ByVal iFrom As Integer, Optional ByVal iTo As Integer = -1) As List(Of Tok)
            If iTo < 0 Then iTo = l.Count
            If iFrom >= iTo Then Return New List(Of Tok)
            Return l.GetRange(iFrom, iTo - iFrom)
        End Function

        ''' <summary>Drops the dbo. schema from names.</summary>
        Public Shared Function StripDbo(ByVal l As List(Of Tok)) As List(Of Tok)
            Dim r As New List(Of Tok)
            For i As Integer = 0 To l.Count - 1
                If (l(i).Kind = TokKind.Word OrElse l(i).Kind = TokKind.Ident) AndAlso l(i).U = "DBO" AndAlso i + 2 < l.Count AndAlso l(i + 1).IsSym(".") AndAlso l(i + 2).IsName Then
                    i += 1
                    Continue For
                End If
                r.Add(l(i))
            Next
            Return r
        End Function

        '------------------------------------------------------------------ statements

        ''' <summary>Parses one batch (GO already split off) into statements and blocks.</summary>
        Public Shared Function Parse(ByVal toks As List(Of Tok)) As List(Of SqlNode)
            Dim p As New BatchParser With {.T = toks}
            Return p.ParseList(False)
        End Function

        Private Class BatchParser
            Public T As List(Of Tok)
            Private P As Integer

            Private Function At(ByVal i As Integer) As Tok
                Return If(i < T.Count, T(i), New Tok(TokKind.Sym, ""))
            End Function

            Public Function ParseList(ByVal bUntilEnd As Boolean) As List(Of SqlNode)
                Dim l As New List(Of SqlNode)
                Do
                    While P < T.Count AndAlso T(P).IsSym(";")
                        P += 1
                    End While
                    If P >= T.Count Then
                        If bUntilEnd Then Throw New SqlEngineException("Incorrect syntax: BEGIN without END.", 102)
                        Return l
                    End If
                    If T(P).IsWord("END") AndAlso bUntilEnd Then
                        P += 1
                        Return l
                    End If
                    l.Add(ParseStatement())
                Loop
            End Function

            Private Function ParseStatement() As SqlNode
                Dim w As Tok = T(P)
                If w.IsWord("BEGIN") AndAlso Not At(P + 1).IsWord("TRAN", "TRANSACTION") Then
                    P += 1
                    Return New SqlNode With {.Kind = "BLOCK", .Body = ParseList(True)}
                End If
                If w.IsWord("IF") Then
                    P += 1
                    Dim node As New SqlNode With {.Kind = "IF", .Toks = Collect(True)}
                    node.Body = New List(Of SqlNode) From {ParseStatement()}
                    While P < T.Count AndAlso T(P).IsSym(";")
                        P += 1
                    End While
                    If P < T.Count AndAlso T(P).IsWord("ELSE") Then
                        P += 1
                        node.ElseBody = New List(Of SqlNode) From {ParseStatement()}
                    End If
                    Return node
                End If
                If (w.IsWord("CREATE", "ALTER") AndAlso At(P + 1).IsWord("PROC", "PROCEDURE")) OrElse
                   (w.IsWord("CREATE") AndAlso At(P + 1).IsWord("OR") AndAlso At(P + 3).IsWord("PROC", "PROCEDURE")) Then
                    Dim node As New SqlNode With {.Kind = "PROC", .Toks = Part(T, P)}
                    P = T.Count
                    Return node
                End If
                Dim st As List(Of Tok) = Collect(False)
                If st.Count = 0 Then Throw New SqlEngineException("Incorrect syntax near '" & w.Text & "'.", 102)
                Return New SqlNode With {.Kind = "STMT", .Toks = st}
            End Function

            ''' <summary>Takes tokens up to the end of a statement (or of an IF condition).</summary>
            Private Function Collect(ByVal bCondition As Boolean) As List(Of Tok)
                Dim st As New List(Of Tok)
                Dim d As Integer = 0, iCase As Integer = 0
                While P < T.Count
                    Dim k As Tok = T(P)
                    If d = 0 Then
                        If k.IsSym(";") AndAlso Not bCondition Then
                            P += 1
                            Exit While
                        End If
                        If iCase = 0 AndAlso k.IsWord("END", "ELSE") Then Exit While
                        If st.Count > 0 AndAlso StartsStatement(st, bCondition) Then Exit While
                    End If
                    If k.IsSym("(") Then d += 1
                    If k.IsSym(")") Then d -= 1
                    If k.IsWord("CASE") Then iCase += 1
                    If k.IsWord("END") AndAlso iCase > 0 Then iCase -= 1
                    st.Add(k)
                    P += 1
                End While
                Return st
            End Function

            ''' <summary>True when the token at P begins a new statement rather than continuing st.</summary>
            Private Function StartsStatement(ByVal st As List(Of Tok), ByVal bCondition As Boolean) As Boolean
                Dim k As Tok = T(P)
                If k.Kind <> TokKind.Word Then Return False
                Dim first As String = If(bCondition, "", st(0).U)
                Dim prev As Tok = st(st.Count - 1)
                Select Case k.U
                    Case "SELECT"
                        If prev.IsWord("UNION", "ALL", "EXCEPT", "INTERSECT") Then Return False
                        If first = "INSERT" Then Return FindTop(st, 0, "SELECT", "VALUES") >= 0
                        If first = "CREATE" OrElse first = "ALTER" Then Return FindTop(st, 0, "VIEW") < 0 OrElse FindTop(st, 0, "SELECT") >= 0
                        If first = "WITH" Then Return FindTop(st, 0, "SELECT", "INSERT", "UPDATE", "DELETE") >= 0
                        Return True
                    Case "INSERT", "UPDATE", "DELETE"
                        If prev.IsWord("ON") AndAlso first <> "SET" Then Return False
                        If first = "WITH" Then Return FindTop(st, 0, "SELECT", "INSERT", "UPDATE", "DELETE") >= 0
                        Return True
                    Case "SET"
                        Return Not (first = "UPDATE" AndAlso FindTop(st, 0, "SET") < 0)
                    Case "IF"
                        Return Not prev.IsWord("TABLE", "VIEW", "PROC", "PROCEDURE")
                    Case "DROP", "ALTER"
                        Return first <> "ALTER"
                    Case "DECLARE", "EXEC", "EXECUTE", "CREATE", "TRUNCATE", "PRINT", "RETURN", "BEGIN", "COMMIT", "ROLLBACK", "USE"
                        Return True
                    Case "WITH"
                        Return At(P + 1).IsName AndAlso (At(P + 2).IsWord("AS") OrElse At(P + 2).IsSym("("))
                End Select
                Return False
            End Function
        End Class

        '------------------------------------------------------------------ DML and queries

        ''' <summary>Translates a SELECT / INSERT / UPDATE / DELETE / WITH statement onto SQLite.</summary>
        Public Shared Function TranslateDml(ByVal st As List(Of Tok), ByVal iTranCount As Integer) As TranslatedSql
            Dim tr As New TSqlTranslator With {.mTranCount = iTranCount}
            Dim res As New TranslatedSql
            Dim l As List(Of Tok) = StripDbo(st)
            Dim iMain As Integer = If(l(0).IsWord("WITH"), FindTop(l, 1, "SELECT", "INSERT", "UPDATE", "DELETE"), 0)
            res.IsQuery = iMain >= 0 AndAlso l(iMain).IsWord("SELECT")
            If res.IsQuery Then ComputeHints(l, iMain, res)
            Select Case l(0).U
                Case "INSERT" : l = FixInsert(l)
                Case "DELETE" : l = FixDelete(l)
                Case "UPDATE" : l = FixUpdate(l)
            End Select
            l = tr.Rewrite(l)
            res.Sql = Emit(l)
            For Each t As Tok In l
                If t.Kind = TokKind.Var AndAlso Not res.Vars.Contains(t.Text) Then res.Vars.Add(t.Text)
            Next
            Return res
        End Function

        ''' <summary>Declared types of the main select list's CAST/CONVERT/GETDATE/NEWID columns.</summary>
        Private Shared Sub ComputeHints(ByVal l As List(Of Tok), ByVal iSelect As Integer, ByVal res As TranslatedSql)
            Dim i As Integer = iSelect + 1
            If i < l.Count AndAlso l(i).IsWord("DISTINCT", "ALL") Then i += 1
            If i < l.Count AndAlso l(i).IsWord("TOP") Then i += If(l(i + 1).IsSym("("), FindClose(l, i + 1) - i + 1, 2)
            Dim iEnd As Integer = FindTop(l, i, "FROM", "INTO", "WHERE", "GROUP", "ORDER", "UNION", "HAVING", "EXCEPT", "INTERSECT")
            For Each item As List(Of Tok) In SplitTop(Part(l, i, If(iEnd < 0, l.Count, iEnd)))
                If item.Count = 0 Then Continue For
                If item(item.Count - 1).IsSym("*") Then
                    res.HintsByPos = Nothing
                    Continue For
                End If
                Dim expr As List(Of Tok) = item
                Dim sAlias As String = Nothing
                Dim iAs As Integer = FindTop(item, 0, "AS")
                If iAs > 0 AndAlso iAs = item.Count - 2 Then
                    sAlias = item(item.Count - 1).Text
                    expr = Part(item, 0, iAs)
                ElseIf item.Count >= 2 AndAlso item(item.Count - 1).IsName AndAlso Not item(item.Count - 2).IsSym(".") Then
                    sAlias = item(item.Count - 1).Text
                    expr = Part(item, 0, item.Count - 1)
                End If
                Dim sType As String = Nothing
                If expr.Count > 2 AndAlso expr(1).IsSym("(") AndAlso FindClose(expr, 1) = expr.Count - 1 Then
                    Select Case expr(0).U
                        Case "CAST"
                            sType = TypeText(Part(expr, FindTop(Part(expr, 2, expr.Count - 1), 0, "AS") + 3, expr.Count - 1))
                        Case "CONVERT", "TRY_CONVERT"
                            sType = TypeText(SplitTop(Part(expr, 2, expr.Count - 1))(0))
                        Case "GETDATE"
                            sType = "datetime"
                        Case "NEWID"
                            sType = "uniqueidentifier"
                        Case "SUM"
                            sType = SumHint(l, iEnd, Part(expr, 2, expr.Count - 1))
                    End Select
                End If
                If sAlias IsNot Nothing AndAlso sType IsNot Nothing Then res.HintsByName(sAlias) = sType
                If res.HintsByPos IsNot Nothing Then res.HintsByPos.Add(sType)
            Next
        End Sub

        ''' <summary>
        ''' The type of SUM(arg) as SQL Server gives it: from a decimal CONVERT/CAST in arg, or
        ''' "sum:table,….column" for the engine to look the column's declared type up.
        ''' </summary>
        Private Shared Function SumHint(ByVal l As List(Of Tok), ByVal iFrom As Integer, ByVal arg As List(Of Tok)) As String
            Dim iConv As Integer = arg.FindIndex(Function(t) t.IsWord("CONVERT", "TRY_CONVERT", "CAST"))
            If iConv >= 0 AndAlso iConv + 1 < arg.Count AndAlso arg(iConv + 1).IsSym("(") Then
                Dim inner As List(Of Tok) = Part(arg, iConv + 2, FindClose(arg, iConv + 1))
                Dim ti As SqlTypeInfo = SqlTypeInfo.Parse(If(arg(iConv).IsWord("CAST"), TypeText(Part(inner, FindTop(inner, 0, "AS") + 1)), TypeText(SplitTop(inner)(0))))
                Return If(ti.Kind = "dec", "decimal(38," & ti.Scale & ")", Nothing)
            End If
            If iFrom < 0 OrElse Not l(iFrom).IsWord("FROM") OrElse Not arg(arg.Count - 1).IsName OrElse Not (arg.Count = 1 OrElse (arg.Count = 3 AndAlso arg(1).IsSym("."))) Then Return Nothing
            Dim iEnd As Integer = FindTop(l, iFrom + 1, "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT")
            Dim items As List(Of FromItem) = ParseFrom(Part(l, iFrom + 1, If(iEnd < 0, l.Count, iEnd)))
            Dim k As Integer = If(arg.Count = 3, FindTarget(items, arg(0).Text), -1)
            Dim tables As IEnumerable(Of String) = If(k >= 0, {items(k).Table}, items.Select(Function(x) x.Table))
            Return "sum:" & String.Join(",", tables) & "." & arg(arg.Count - 1).Text
        End Function

        Private Shared Function TypeText(ByVal l As List(Of Tok)) As String
            Return String.Concat(l.Select(Function(t) t.Text))
        End Function

        ''' <summary>INSERT t … → INSERT INTO t …; INSERT INTO t (SELECT …) → without the parentheses.</summary>
        Private Shared Function FixInsert(ByVal l As List(Of Tok)) As List(Of Tok)
            l = New List(Of Tok)(l)
            If l.Count > 1 AndAlso Not l(1).IsWord("INTO") Then l.Insert(1, New Tok(TokKind.Word, "INTO"))
            Dim i As Integer = 3
            For pass As Integer = 1 To 2
                If i + 1 < l.Count AndAlso l(i).IsSym("(") Then
                    Dim j As Integer = FindClose(l, i)
                    If l(i + 1).IsWord("SELECT", "WITH") Then
                        l.RemoveAt(j)
                        l.RemoveAt(i)
                        Exit For
                    End If
                    i = j + 1
                End If
            Next
            Return l
        End Function

        ''' <summary>Splits a FROM clause into its tables / subqueries, join words and ON conditions.</summary>
        Private Shared Function ParseFrom(ByVal l As List(Of Tok)) As List(Of FromItem)
            Dim items As New List(Of FromItem) From {New FromItem}
            Dim d As Integer = 0
            Dim i As Integer = 0
            While i < l.Count
                Dim t As Tok = l(i)
                Dim cur As FromItem = items(items.Count - 1)
                Dim nxt As Tok = If(i + 1 < l.Count, l(i + 1), New Tok(TokKind.Sym, ""))
                If d = 0 AndAlso (t.IsSym(",") OrElse t.IsWord("JOIN") OrElse (t.IsWord("INNER", "LEFT", "RIGHT", "FULL", "CROSS") AndAlso nxt.IsWord("JOIN", "OUTER"))) Then
                    cur = New FromItem
                    items.Add(cur)
                    While i < l.Count AndAlso (l(i).IsSym(",") OrElse l(i).IsWord("INNER", "LEFT", "RIGHT", "FULL", "CROSS", "OUTER", "JOIN"))
                        cur.Prefix.Add(l(i))
                        i += 1
                        If cur.Prefix(cur.Prefix.Count - 1).IsWord("JOIN") OrElse cur.Prefix(cur.Prefix.Count - 1).IsSym(",") Then Exit While
                    End While
                    Continue While
                End If
                If t.IsSym("(") Then d += 1
                If t.IsSym(")") Then d -= 1
                If d = 0 AndAlso t.IsWord("ON") AndAlso cur.OnCond Is Nothing Then
                    cur.OnCond = New List(Of Tok)
                ElseIf cur.OnCond IsNot Nothing Then
                    cur.OnCond.Add(t)
                Else
                    cur.Source.Add(t)
                End If
                i += 1
            End While
            For Each it As FromItem In items
                Dim s As List(Of Tok) = it.Source
                If s.Count = 0 Then Continue For
                If s(0).IsName Then it.Table = s(0).Text
                If s.Count >= 2 AndAlso s(s.Count - 1).IsName AndAlso Not s(s.Count - 2).IsSym(".") Then it.Alias = s(s.Count - 1).Text
            Next
            Return items
        End Function

        Private Shared Function EmitFrom(ByVal items As List(Of FromItem)) As List(Of Tok)
            Dim r As New List(Of Tok)
            For Each it As FromItem In items
                r.AddRange(it.Prefix)
                r.AddRange(it.Source)
                If it.OnCond IsNot Nothing Then
                    r.Add(New Tok(TokKind.Word, "ON"))
                    r.AddRange(it.OnCond)
                End If
            Next
            Return r
        End Function

        ''' <summary>The FROM item that is the target named x (by alias first, then by table name), or -1.</summary>
        Private Shared Function FindTarget(ByVal items As List(Of FromItem), ByVal x As String) As Integer
            For k As Integer = 0 To items.Count - 1
                If String.Equals(items(k).Alias, x, StringComparison.OrdinalIgnoreCase) Then Return k
            Next
            For k As Integer = 0 To items.Count - 1
                If String.Equals(items(k).Table, x, StringComparison.OrdinalIgnoreCase) Then Return k
            Next
            Return -1
        End Function

        ''' <summary>
        ''' DELETE t WHERE … → DELETE FROM t WHERE …; DELETE x FROM t AS x JOIN … WHERE … → DELETE FROM t
        ''' WHERE rowid IN (SELECT x.rowid FROM t AS x JOIN … WHERE …).
        ''' </summary>
        Private Shared Function FixDelete(ByVal l As List(Of Tok)) As List(Of Tok)
            Dim i As Integer = If(l.Count > 1 AndAlso l(1).IsWord("FROM"), 2, 1)
            If i + 1 < l.Count AndAlso l(i + 1).IsWord("FROM") Then
                Dim x As String = l(i).Text
                Dim iWhere As Integer = FindTop(l, i + 2, "WHERE")
                Dim fromToks As List(Of Tok) = Part(l, i + 2, If(iWhere < 0, l.Count, iWhere))
                Dim items As List(Of FromItem) = ParseFrom(fromToks)
                Dim k As Integer = FindTarget(items, x)
                Dim sTable As String = If(k >= 0, items(k).Table, x)
                Dim sRef As String = If(k >= 0 AndAlso items(k).Alias <> "", items(k).Alias, sTable)
                Dim r As List(Of Tok) = Tokenize("DELETE FROM")
                r.Add(New Tok(TokKind.Ident, sTable))
                r.AddRange(Tokenize("WHERE rowid IN ( SELECT"))
                r.Add(New Tok(TokKind.Ident, sRef))
                r.AddRange(Tokenize(". rowid FROM"))
                r.AddRange(fromToks)
                If iWhere >= 0 Then r.AddRange(Part(l, iWhere))
                r.Add(New Tok(TokKind.Sym, ")"))
                Return r
            End If
            If i = 1 Then
                l = New List(Of Tok)(l)
                l.Insert(1, New Tok(TokKind.Word, "FROM"))
            End If
            Return l
        End Function

        ''' <summary>
        ''' UPDATE x SET x.c = … FROM t AS x JOIN u ON cond WHERE w → UPDATE t AS x SET c = … FROM u WHERE
        ''' (cond) AND (w); qualifiers on SET columns are dropped.
        ''' </summary>
        Private Shared Function FixUpdate(ByVal l As List(Of Tok)) As List(Of Tok)
            Dim iSet As Integer = FindTop(l, 1, "SET")
            If iSet < 0 Then Return l
            Dim iFrom As Integer = FindTop(l, iSet, "FROM")
            Dim iWhere As Integer = FindTop(l, If(iFrom < 0, iSet, iFrom), "WHERE")
            Dim iSetEnd As Integer = If(iFrom >= 0, iFrom, If(iWhere >= 0, iWhere, l.Count))
            Dim assigns As New List(Of Tok)
            For Each a As List(Of Tok) In SplitTop(Part(l, iSet + 1, iSetEnd))
                If assigns.Count > 0 Then assigns.Add(New Tok(TokKind.Sym, ","))
                If a.Count > 3 AndAlso a(1).IsSym(".") AndAlso a(3).IsSym("=") Then a = Part(a, 2)
                assigns.AddRange(a)
            Next
            Dim whereToks As List(Of Tok) = If(iWhere >= 0, Part(l, iWhere + 1), Nothing)
            Dim r As New List(Of Tok) From {l(0)}
            Dim target As List(Of Tok) = Part(l, 1, iSet)
            Dim fromToks As List(Of Tok) = Nothing
            Dim moved As List(Of Tok) = Nothing
            If iFrom >= 0 Then
                Dim items As List(Of FromItem) = ParseFrom(Part(l, iFrom + 1, If(iWhere >= 0, iWhere, l.Count)))
                Dim k As Integer = If(target.Count = 1, FindTarget(items, target(0).Text), -1)
                If k >= 0 Then
                    target = New List(Of Tok) From {New Tok(TokKind.Ident, items(k).Table)}
                    If items(k).Alias <> "" Then
                        target.Add(New Tok(TokKind.Word, "AS"))
                        target.Add(New Tok(TokKind.Ident, items(k).Alias))
                    End If
                    If k = 0 AndAlso items.Count > 1 Then
                        moved = items(1).OnCond
                        items(1).OnCond = Nothing
                        items(1).Prefix.Clear()
                    ElseIf k > 0 Then
                        moved = items(k).OnCond
                    End If
                    items.RemoveAt(k)
                End If
                If items.Count > 0 Then fromToks = EmitFrom(items)
            End If
            r.AddRange(target)
            r.Add(New Tok(TokKind.Word, "SET"))
            r.AddRange(assigns)
            If fromToks IsNot Nothing Then
                r.Add(New Tok(TokKind.Word, "FROM"))
                r.AddRange(fromToks)
            End If
            If moved IsNot Nothing OrElse whereToks IsNot Nothing Then r.Add(New Tok(TokKind.Word, "WHERE"))
            If moved IsNot Nothing Then
                r.Add(New Tok(TokKind.Sym, "("))
                r.AddRange(moved)
                r.Add(New Tok(TokKind.Sym, ")"))
                If whereToks IsNot Nothing Then r.Add(New Tok(TokKind.Word, "AND"))
            End If
            If whereToks IsNot Nothing Then
                r.Add(New Tok(TokKind.Sym, "("))
                r.AddRange(whereToks)
                r.Add(New Tok(TokKind.Sym, ")"))
            End If
            Return r
        End Function

        ''' <summary>
        ''' Expression rewrites on one nesting level (inner parentheses and CASE bodies recursively):
        ''' catalogs, ISNULL, LEFT, CAST/CONVERT/TRY_CONVERT, @@trancount, variables, string
        ''' literals' collation, TOP → LIMIT and "+" → concatenation or addition.
        ''' </summary>
        Private Function Rewrite(ByVal l As List(Of Tok)) As List(Of Tok)
            Dim a As New List(Of Tok)
            Dim i As Integer = 0
            While i < l.Count
                Dim t As Tok = l(i)
                Dim nxt As Tok = If(i + 1 < l.Count, l(i + 1), Nothing)
                Dim bCall As Boolean = nxt IsNot Nothing AndAlso nxt.IsSym("(")
                If t.IsSym("(") Then
                    Dim j As Integer = FindClose(l, i)
                    a.Add(t)
                    a.AddRange(Rewrite(Part(l, i + 1, j)))
                    a.Add(l(j))
                    i = j + 1
                    Continue While
                End If
                If t.IsWord("CASE") Then
                    Dim j As Integer = FindCaseEnd(l, i)
                    a.Add(t)
                    a.AddRange(Rewrite(Part(l, i + 1, j)))
                    a.Add(l(j))
                    i = j + 1
                    Continue While
                End If
                If bCall AndAlso t.IsWord("LEFT") Then
                    ' LEFT(x, n) → substr(x, 1, n)
                    Dim j As Integer = FindClose(l, i + 1)
                    Dim args As List(Of List(Of Tok)) = SplitTop(Part(l, i + 2, j))
                    a.AddRange(Tokenize("substr ("))
                    a.AddRange(Rewrite(args(0)))
                    a.AddRange(Tokenize(", 1 ,"))
                    a.AddRange(Rewrite(args(1)))
                    a.Add(New Tok(TokKind.Sym, ")"))
                    i = j + 1
                    Continue While
                End If
                If bCall AndAlso t.IsWord("CAST", "CONVERT", "TRY_CONVERT") Then
                    Dim j As Integer = FindClose(l, i + 1)
                    Dim inner As List(Of Tok) = Part(l, i + 2, j)
                    Dim sType As String, value As List(Of Tok), style As List(Of Tok) = Nothing
                    If t.IsWord("CAST") Then
                        Dim iAs As Integer = FindTop(inner, 0, "AS")
                        value = Part(inner, 0, iAs)
                        sType = TypeText(Part(inner, iAs + 1))
                    Else
                        Dim args As List(Of List(Of Tok)) = SplitTop(inner)
                        sType = TypeText(args(0))
                        value = args(1)
                        If args.Count > 2 Then style = args(2)
                    End If
                    a.Add(New Tok(TokKind.Word, If(t.IsWord("TRY_CONVERT"), "vdb_tryconvert", "vdb_convert")))
                    a.Add(New Tok(TokKind.Sym, "("))
                    a.Add(New Tok(TokKind.Str, sType) With {.Collate = SqlTypeInfo.Parse(sType).Kind = "text"})
                    a.Add(New Tok(TokKind.Sym, ","))
                    a.AddRange(Rewrite(value))
                    If style IsNot Nothing Then
                        a.Add(New Tok(TokKind.Sym, ","))
                        a.AddRange(Rewrite(style))
                    End If
                    a.Add(New Tok(TokKind.Sym, ")"))
                    i = j + 1
                    Continue While
                End If
                If bCall AndAlso t.IsWord("DATEADD") AndAlso i + 2 < l.Count AndAlso l(i + 2).Kind = TokKind.Word Then
                    ' DATEADD(year, n, d): the date part as text for the DATEADD function
                    a.Add(t)
                    a.Add(nxt)
                    a.Add(New Tok(TokKind.Str, l(i + 2).Text))
                    i += 3
                    Continue While
                End If
                Dim sCatalog As String = Nothing, sAlias As String = Nothing, iSkip As Integer = 0
                If t.Kind = TokKind.Ident AndAlso t.U = "DATABASE SCHEMA" Then
                    sCatalog = DbSchemaSql : sAlias = t.Text
                ElseIf t.IsWord("SYS", "INFORMATION_SCHEMA") AndAlso nxt IsNot Nothing AndAlso nxt.IsSym(".") AndAlso i + 2 < l.Count AndAlso l(i + 2).U = "TABLES" Then
                    sCatalog = If(t.IsWord("SYS"), SysTablesSql, InfoTablesSql) : sAlias = "tables" : iSkip = 2
                End If
                If sCatalog IsNot Nothing Then
                    a.Add(New Tok(TokKind.Raw, sCatalog))
                    i += iSkip + 1
                    If i >= l.Count OrElse Not (l(i).IsName OrElse l(i).IsWord("AS")) Then
                        a.Add(New Tok(TokKind.Word, "AS"))
                        a.Add(New Tok(TokKind.Ident, sAlias))
                    End If
                    Continue While
                End If
                If bCall AndAlso t.IsWord("ISNULL") Then
                    t = New Tok(TokKind.Word, "IFNULL")
                ElseIf t.Kind = TokKind.Var Then
                    t = If(t.U = "@@TRANCOUNT", New Tok(TokKind.Num, mTranCount.ToString()), New Tok(TokKind.Var, t.Text.ToLowerInvariant()) With {.Collate = True})
                ElseIf t.Kind = TokKind.Str Then
                    t = New Tok(TokKind.Str, t.Text) With {.Collate = Not (i > 0 AndAlso l(i - 1).IsWord("AS"))}
                End If
                a.Add(t)
                i += 1
            End While
            a = TopToLimit(a)
            Return RewritePlus(a)
        End Function

        ''' <summary>SELECT [DISTINCT] TOP n / TOP (n) … → SELECT … LIMIT n, on this nesting level (TOP … PERCENT is dropped).</summary>
        Private Shared Function TopToLimit(ByVal a As List(Of Tok)) As List(Of Tok)
            Dim d As Integer = 0
            For i As Integer = 0 To a.Count - 2
                If a(i).IsSym("(") Then d += 1
                If a(i).IsSym(")") Then d -= 1
                If d <> 0 OrElse Not a(i).IsWord("SELECT") Then Continue For
                Dim k As Integer = i + 1
                If a(k).IsWord("DISTINCT", "ALL") Then k += 1
                If k >= a.Count OrElse Not a(k).IsWord("TOP") Then Continue For
                Dim iEnd As Integer = If(a(k + 1).IsSym("("), FindClose(a, k + 1), k + 1)
                Dim arg As List(Of Tok) = Part(a, k + 1, iEnd + 1)
                Dim bPercent As Boolean = iEnd + 1 < a.Count AndAlso a(iEnd + 1).IsWord("PERCENT")
                Dim r As List(Of Tok) = Part(a, 0, k)
                r.AddRange(Part(a, iEnd + If(bPercent, 2, 1)))
                ' With PERCENT, the TOP clause is removed and no LIMIT is added, so the query
                ' returns every row, unlike T-SQL, where TOP 10 PERCENT returns only a tenth of
                ' the rows.
                If bPercent Then Return r
                r.Add(New Tok(TokKind.Word, "LIMIT"))
                r.AddRange(arg)
                Return r
            Next
            Return a
        End Function

        ''' <summary>
        ''' T-SQL "+" on this nesting level: a chain of "+" with a string literal becomes "||"; any
        ''' other chain calls vdb_plus, which adds numbers and concatenates text.
        ''' </summary>
        Private Shared Function RewritePlus(ByVal a As List(Of Tok)) As List(Of Tok)
            If Not a.Any(Function(t) t.IsSym("+")) Then Return a
            ' Units: operands (names, literals, calls, groups, CASE…END; unary signs and "*" "/" "%"
            ' folded in), "+" (P) and "-" (M) operators, and delimiters (D).
            Dim units As New List(Of List(Of Tok))
            Dim kinds As New List(Of Char)
            Dim i As Integer = 0
            While i < a.Count
                Dim t As Tok = a(i)
                Dim j As Integer = i
                Dim kind As Char = "D"c
                Dim lastKind As Char = If(kinds.Count > 0, kinds(kinds.Count - 1), "D"c)
                If t.IsSym("(") Then
                    j = FindClose(a, i) : kind = "O"c
                ElseIf t.IsWord("CASE") Then
                    j = FindCaseEnd(a, i) : kind = "O"c
                ElseIf t.IsName OrElse t.Kind = TokKind.Str OrElse t.Kind = TokKind.Num OrElse t.Kind = TokKind.Var OrElse t.Kind = TokKind.Raw Then
                    kind = "O"c
                    While j + 2 < a.Count AndAlso a(j + 1).IsSym(".")
                        j += 2
                    End While
                    If j + 1 < a.Count AndAlso a(j + 1).IsSym("(") Then j = FindClose(a, j + 1)
                ElseIf t.IsSym("+") OrElse t.IsSym("-") Then
                    kind = If(lastKind <> "O"c, "U"c, If(t.IsSym("+"), "P"c, "M"c))
                ElseIf (t.IsSym("*") OrElse t.IsSym("/") OrElse t.IsSym("%")) AndAlso lastKind = "O"c Then
                    kind = "X"c
                End If
                Dim u As List(Of Tok) = Part(a, i, j + 1)
                While j + 2 < a.Count AndAlso a(j + 1).IsWord("COLLATE")
                    u.AddRange(Part(a, j + 1, j + 3))
                    j += 2
                End While
                i = j + 1
                If kind = "O"c AndAlso lastKind = "U"c Then
                    units(units.Count - 1).AddRange(u)
                    kinds(kinds.Count - 1) = "O"c
                Else
                    units.Add(u)
                    kinds.Add(kind)
                End If
                Dim n As Integer = kinds.Count
                If n >= 3 AndAlso kinds(n - 1) = "O"c AndAlso kinds(n - 2) = "X"c AndAlso kinds(n - 3) = "O"c Then
                    units(n - 3).AddRange(units(n - 2))
                    units(n - 3).AddRange(units(n - 1))
                    units.RemoveRange(n - 2, 2)
                    kinds.RemoveRange(n - 2, 2)
                End If
            End While
            ' Fold each chain operand (+|- operand)* that holds a "+".
            Dim r As New List(Of Tok)
            Dim k As Integer = 0
            While k < units.Count
                If kinds(k) <> "O"c Then
                    r.AddRange(units(k))
                    k += 1
                    Continue While
                End If
                Dim e As Integer = k
                While e + 2 < units.Count AndAlso (kinds(e + 1) = "P"c OrElse kinds(e + 1) = "M"c) AndAlso kinds(e + 2) = "O"c
                    e += 2
                End While
                Dim bPlus As Boolean = False, bText As Boolean = False
                For m As Integer = k To e
                    If kinds(m) = "P"c Then bPlus = True
                    If kinds(m) = "O"c AndAlso units(m)(0).Kind = TokKind.Str Then bText = True
                Next
                If Not bPlus Then
                    For m As Integer = k To e
                        r.AddRange(units(m))
                    Next
                Else
                    Dim acc As List(Of Tok) = units(k)
                    For m As Integer = k + 1 To e Step 2
                        Dim nw As New List(Of Tok)
                        If kinds(m) = "P"c AndAlso Not bText Then nw.Add(New Tok(TokKind.Word, "vdb_plus"))
                        nw.Add(New Tok(TokKind.Sym, "("))
                        nw.AddRange(acc)
                        nw.Add(New Tok(TokKind.Sym, If(kinds(m) = "M"c, "-", If(bText, "||", ","))))
                        nw.AddRange(units(m + 1))
                        nw.Add(New Tok(TokKind.Sym, ")"))
                        acc = nw
                    Next
                    r.AddRange(acc)
                End If
                k = e + 1
            End While
            Return r
        End Function

        '------------------------------------------------------------------ DDL

        ''' <summary>A T-SQL column definition as SQLite text; the type is kept as "t_" + type for typed reads.</summary>
        Public Shared Function ColumnDef(ByVal d As List(Of Tok)) As String
            Dim sb As New StringBuilder(New Tok(TokKind.Ident, d(0).Text).Sql())
            Dim i As Integer = 2
            Dim sType As String = d(1).Text
            If i < d.Count AndAlso d(i).IsSym("(") Then
                Dim j As Integer = FindClose(d, i)
                sType &= TypeText(Part(d, i, j + 1))
                i = j + 1
            End If
            Dim ti As SqlTypeInfo = SqlTypeInfo.Parse(sType)
            Dim bIdentity As Boolean = False, bNotNull As Boolean = False
            Dim rest As New StringBuilder
            While i < d.Count
                Dim t As Tok = d(i)
                If t.IsWord("IDENTITY") Then
                    bIdentity = True
                    If i + 1 < d.Count AndAlso d(i + 1).IsSym("(") Then i = FindClose(d, i + 1)
                ElseIf t.IsWord("NOT") AndAlso i + 1 < d.Count AndAlso d(i + 1).IsWord("NULL") Then
                    bNotNull = True
                    i += 1
                ElseIf t.IsWord("CONSTRAINT", "COLLATE") Then
                    i += 1
                ElseIf t.IsWord("DEFAULT") Then
                    Dim j As Integer = i + 1
                    If d(j).IsSym("-") OrElse d(j).IsSym("+") Then j += 1
                    If d(j).IsSym("(") Then
                        j = FindClose(d, j)
                    ElseIf j + 1 < d.Count AndAlso d(j + 1).IsSym("(") Then
                        j = FindClose(d, j + 1)
                    End If
                    Dim expr As List(Of Tok) = Part(d, i + 1, j + 1).Select(Function(x) If(x.IsWord("TRUE"), New Tok(TokKind.Num, "1"), If(x.IsWord("FALSE"), New Tok(TokKind.Num, "0"), x))).ToList()
                    rest.Append(" DEFAULT (" & Emit(expr) & ")")
                    i = j
                ElseIf t.IsWord("PRIMARY") Then
                    rest.Append(" PRIMARY KEY")
                    i += 1
                ElseIf t.IsWord("UNIQUE") Then
                    rest.Append(" UNIQUE")
                ElseIf t.IsWord("CHECK") AndAlso i + 1 < d.Count AndAlso d(i + 1).IsSym("(") Then
                    ' A CHECK constraint on a column is skipped along with its parenthesised
                    ' condition, so this stub never enforces it, unlike the T-SQL that VistaDB
                    ' accepts, where an insert or update that breaks the check fails.
                    i = FindClose(d, i + 1)
                ElseIf t.IsWord("REFERENCES") Then
                    ' A REFERENCES clause ends the column definition here, and it is dropped with
                    ' every token after it, so the SQLite table gets no foreign key, unlike
                    ' VistaDB, which enforces foreign keys declared in T-SQL.
                    Exit While
                End If
                i += 1
            End While
            sb.Append(" " & ti.StorageName(bIdentity))
            If ti.Kind = "text" OrElse ti.Kind = "date" OrElse ti.Kind = "guid" Then sb.Append(" COLLATE VDBTEXT")
            If bNotNull AndAlso Not bIdentity Then sb.Append(" NOT NULL")
            sb.Append(rest)
            Return sb.ToString()
        End Function

        ''' <summary>PRIMARY KEY / UNIQUE (cols) as SQLite text; other table constraints give "".</summary>
        Public Shared Function KeyConstraint(ByVal d As List(Of Tok)) As String
            Dim iKey As Integer = d.FindIndex(Function(x) x.IsWord("PRIMARY", "UNIQUE"))
            ' A table constraint other than PRIMARY KEY or UNIQUE, such as FOREIGN KEY or CHECK,
            ' gives "", and CreateTable then leaves it out of the SQLite table, so this stub does
            ' not enforce it.
            If iKey < 0 Then Return ""
            Dim iOpen As Integer = d.FindIndex(Function(x) x.IsSym("("))
            Return If(d(iKey).IsWord("PRIMARY"), "PRIMARY KEY ", "UNIQUE ") & Emit(Part(d, iOpen, FindClose(d, iOpen) + 1))
        End Function

        ''' <summary>CREATE TABLE name ( … ) → the table's name and its SQLite CREATE TABLE.</summary>
        Public Shared Function CreateTable(ByVal l As List(Of Tok), ByRef sTable As String) As String
            sTable = l(2).Text
            Dim iOpen As Integer = 3
            Dim defs As New List(Of String)
            For Each d As List(Of Tok) In SplitTop(Part(l, iOpen + 1, FindClose(l, iOpen)))
                If d.Count = 0 Then Continue For
                If d(0).IsWord("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX") Then
                    Dim s As String = KeyConstraint(d)
                    If s <> "" Then defs.Add(s)
                Else
                    defs.Add(ColumnDef(d))
                End If
            Next
            Return "CREATE TABLE " & New Tok(TokKind.Ident, sTable).Sql() & " (" & String.Join(", ", defs) & ")"
        End Function

    End Class

End Namespace
