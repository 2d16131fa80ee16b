' Stand-in for the VistaDB embedded database engine (written from the program's calls):
' T-SQL declared types and value conversions between .NET, SQLite storage and T-SQL types.
Imports System.Globalization

Namespace VistaDB.Sql

    ''' <summary>
    ''' A declared T-SQL type split into its parts, e.g. "decimal(18,2)" gives decimal, 18, 2. Tables
    ''' keep their types in SQLite as "t_" + the T-SQL type (plus "_identity", or "_text" for dates), which
    ''' gives SQLite the right affinity (text for dates, so a 'yyyyMMdd' literal stays a date string) and
    ''' keeps Mono.Data.Sqlite from converting values on its own.
    ''' </summary>
    Friend Class SqlTypeInfo
        Public Base As String = "nvarchar"
        Public Size As Integer = -1
        Public Precision As Integer
        Public Scale As Integer
        Public IsIdentity As Boolean

        Private Shared ReadOnly mCache As New Dictionary(Of String, SqlTypeInfo)(StringComparer.OrdinalIgnoreCase)

        Public Shared Function Parse(ByVal strType As String) As SqlTypeInfo
            If String.IsNullOrEmpty(strType) Then Return Nothing
            SyncLock mCache
                Dim t As SqlTypeInfo = Nothing
                If mCache.TryGetValue(strType, t) Then Return t
                t = New SqlTypeInfo
                Dim s As String = strType.Trim().ToLowerInvariant()
                If s.StartsWith("t_") Then s = s.Substring(2)
                If s.EndsWith("_identity") Then
                    t.IsIdentity = True
                    s = s.Substring(0, s.Length - 9)
                End If
                If s.EndsWith("_text") Then s = s.Substring(0, s.Length - 5)
                Dim args() As String = {}
                Dim p As Integer = s.IndexOf("("c)
                If p >= 0 Then
                    args = s.Substring(p + 1).Replace(")", "").Split(","c)
                    s = s.Substring(0, p)
                End If
                s = s.Trim()
                Select Case s
                    Case "integer" : s = "bigint"
                    Case "numeric" : s = "decimal"
                    ' datetimeoffset becomes plain datetime here, so any time zone offset is not
                    ' kept.
                    Case "datetime2", "smalldatetime", "datetimeoffset" : s = "datetime"
                    Case "smallmoney" : s = "money"
                    Case "binary", "blob" : s = "varbinary"
                    Case "double" : s = "float"
                    Case "sysname" : s = "nvarchar" : args = {"128"}
                    Case "int", "bigint", "smallint", "tinyint", "bit", "decimal", "money", "float", "real", "datetime", "date",
                         "nvarchar", "varchar", "nchar", "char", "ntext", "text", "uniqueidentifier", "varbinary", "image"
                    ' An unknown type name is taken as nvarchar without complaint, where SQL
                    ' Server rejects a data type it cannot find.
                    Case Else : s = "nvarchar"
                End Select
                t.Base = s
                Select Case t.Kind
                    Case "text", "bin"
                        Dim n As Integer
                        If args.Length > 0 AndAlso Integer.TryParse(args(0).Trim(), n) Then t.Size = n
                    Case "dec"
                        t.Precision = If(s = "money", 19, 18)
                        t.Scale = If(s = "money", 4, 0)
                        If args.Length > 0 Then Integer.TryParse(args(0).Trim(), t.Precision)
                        If args.Length > 1 Then Integer.TryParse(args(1).Trim(), t.Scale)
                End Select
                mCache(strType) = t
                Return t
            End SyncLock
        End Function

        ''' <summary>int, bigint, bit, dec, float, date, guid, bin or text.</summary>
        Public ReadOnly Property Kind As String
            Get
                Select Case Base
                    Case "int", "smallint", "tinyint" : Return "int"
                    Case "bigint" : Return "bigint"
                    Case "bit" : Return "bit"
                    Case "decimal", "money" : Return "dec"
                    Case "float", "real" : Return "float"
                    Case "datetime", "date" : Return "date"
                    Case "uniqueidentifier" : Return "guid"
                    Case "varbinary", "image" : Return "bin"
                    Case Else : Return "text"
                End Select
            End Get
        End Property

        ''' <summary>The .NET type a value of this type is read as.</summary>
        Public Function ClrType() As Type
            Select Case Kind
                Case "int" : Return GetType(Integer)
                Case "bigint" : Return GetType(Long)
                Case "bit" : Return GetType(Boolean)
                Case "dec" : Return GetType(Decimal)
                Case "float" : Return GetType(Double)
                Case "date" : Return GetType(DateTime)
                Case "guid" : Return GetType(Guid)
                Case "bin" : Return GetType(Byte())
                Case Else : Return GetType(String)
            End Select
        End Function

        ''' <summary>The type as written in SQLite's schema.</summary>
        Public Function StorageName(Optional ByVal bIdentity As Boolean = False) As String
            Dim s As String = "t_" & Base
            If Size > 0 Then s &= "(" & Size & ")"
            If Base = "decimal" Then s &= "(" & Precision & "," & Scale & ")"
            If bIdentity OrElse IsIdentity Then s &= "_identity"
            If Kind = "date" Then s &= "_text"
            Return s
        End Function
    End Class

    Friend Module SqlValue
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Public Const CanonicalFormat As String = "yyyy-MM-dd HH:mm:ss"

        Public Function IsNull(ByVal v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        Public Function IsCanonicalDate(ByVal s As String) As Boolean
            Return s.Length = 19 AndAlso s(4) = "-"c AndAlso s(7) = "-"c AndAlso s(10) = " "c AndAlso s(13) = ":"c AndAlso s(16) = ":"c AndAlso Char.IsDigit(s(0))
        End Function

        ''' <summary>Reads a date from canonical text, a culture string (current, then invariant) or ISO text.</summary>
        Public Function TryParseDate(ByVal v As Object, ByRef d As DateTime) As Boolean
            If TypeOf v Is DateTime Then d = CDate(v) : Return True
            If Not TypeOf v Is String Then Return False
            Dim s As String = CStr(v).Trim()
            If s = "" Then Return False
            If IsCanonicalDate(s) AndAlso DateTime.TryParseExact(s, CanonicalFormat, Inv, DateTimeStyles.None, d) Then Return True
            If s.Length = 8 AndAlso IsNumeric(s) AndAlso DateTime.TryParseExact(s, "yyyyMMdd", Inv, DateTimeStyles.None, d) Then Return True
            If Not s.Any(Function(c) c = "/"c OrElse c = "-"c OrElse c = "."c OrElse Char.IsLetter(c)) Then Return False
            Return DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) OrElse
                DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, d)
        End Function

        Public Function Canonical(ByVal d As DateTime) As String
            Return d.ToString(CanonicalFormat, Inv)
        End Function

        ''' <summary>
        ''' The collation of text and date columns and of string literals: case- and
        ''' trailing-blank-insensitive; a canonical date against another date string compares as dates.
        ''' </summary>
        Public Function CompareText(ByVal a As String, ByVal b As String) As Integer
            Dim ca As Boolean = IsCanonicalDate(a), cb As Boolean = IsCanonicalDate(b)
            If ca <> cb Then
                Dim da, db As DateTime
                If TryParseDate(a, da) AndAlso TryParseDate(b, db) Then Return da.CompareTo(db)
            End If
            Return String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>.NET value as SQLite stores it: Long, Double, String, Byte() or DBNull.</summary>
        Public Function ToSqlite(ByVal v As Object) As Object
            If IsNull(v) Then Return DBNull.Value
            Select Case True
                Case TypeOf v Is String, TypeOf v Is Byte(), TypeOf v Is Long, TypeOf v Is Double : Return v
                Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
                Case TypeOf v Is Integer, TypeOf v Is Short, TypeOf v Is Byte, TypeOf v Is SByte, TypeOf v Is UInteger, TypeOf v Is UShort : Return CLng(v)
                Case TypeOf v Is Decimal, TypeOf v Is Single : Return CDbl(v)
                Case TypeOf v Is DateTime : Return Canonical(CDate(v))
                Case TypeOf v Is Guid : Return v.ToString().ToUpperInvariant()
                Case Else : Return Convert.ToString(v, Inv)
            End Select
        End Function

        Private Function TryNumber(ByVal v As Object, ByRef dec As Decimal) As Boolean
            Select Case True
                Case TypeOf v Is Long, TypeOf v Is Integer : dec = CDec(v) : Return True
                Case TypeOf v Is Double
                    Try
                        dec = CDec(CDbl(v)) : Return True
                    Catch ex As OverflowException
                        Return False
                    End Try
                Case TypeOf v Is String
                    Dim s As String = CStr(v).Trim()
                    Return Decimal.TryParse(s, NumberStyles.Float, Inv, dec) OrElse
                        Decimal.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, dec)
            End Select
            Return False
        End Function

        Public Function IsNumber(ByVal v As Object) As Boolean
            Dim d As Decimal
            Return Not IsNull(v) AndAlso TryNumber(v, d)
        End Function

        Private Function FormatDouble(ByVal d As Double) As String
            Return d.ToString("0.###############", Inv)
        End Function

        Private Function ConversionError(ByVal v As Object, ByVal t As SqlTypeInfo) As Exception
            If t.Kind = "date" Then Return New SqlEngineException("Conversion failed when converting date and/or time from character string.", 241)
            Return New SqlEngineException("Conversion failed when converting the value '" & Convert.ToString(v, Inv) & "' to data type " & t.Base & ".", 245)
        End Function

        ''' <summary>
        ''' CONVERT/CAST to a T-SQL type; the result is a SQLite storage value (dates as canonical
        ''' text, bits as 1/0, decimals rounded to their scale). Empty text gives NULL. With bTry a
        ''' value that does not convert gives NULL instead of an error.
        ''' </summary>
        Public Function ConvertTo(ByVal v As Object, ByVal t As SqlTypeInfo, Optional ByVal iStyle As Integer = -1, Optional ByVal bTry As Boolean = False) As Object
            If IsNull(v) Then Return DBNull.Value
            v = ToSqlite(v)
            ' Blank text cast to any non-text type gives NULL here, where T-SQL gives 0 for int
            ' and 1900-01-01 for datetime.
            If t.Kind <> "text" AndAlso TypeOf v Is String AndAlso CStr(v).Trim() = "" Then Return DBNull.Value
            Try
                Dim dec As Decimal
                Select Case t.Kind
                    Case "int", "bigint"
                        If Not TryNumber(v, dec) OrElse (TypeOf v Is String AndAlso dec <> Decimal.Truncate(dec)) Then Throw ConversionError(v, t)
                        dec = Decimal.Truncate(dec)
                        If t.Kind = "int" AndAlso (dec > Integer.MaxValue OrElse dec < Integer.MinValue) Then Throw New SqlEngineException("Arithmetic overflow error converting expression to data type int.", 8115)
                        Return CLng(dec)
                    Case "bit"
                        If TypeOf v Is String Then
                            Select Case CStr(v).Trim().ToLowerInvariant()
                                Case "true", "1" : Return 1L
                                Case "false", "0" : Return 0L
                            End Select
                        End If
                        If Not TryNumber(v, dec) Then Throw ConversionError(v, t)
                        Return If(dec <> 0, 1L, 0L)
                    Case "dec"
                        If Not TryNumber(v, dec) Then Throw ConversionError(v, t)
                        dec = Math.Round(dec, t.Scale, MidpointRounding.AwayFromZero)
                        If t.Precision < 29 AndAlso Math.Abs(dec) >= CDec(Math.Pow(10, t.Precision - t.Scale)) Then Throw New SqlEngineException("Arithmetic overflow error converting to data type numeric.", 8115)
                        Return CDbl(dec)
                    Case "float"
                        If TypeOf v Is Double Then Return v
                        If Not TryNumber(v, dec) Then Throw ConversionError(v, t)
                        Return CDbl(dec)
                    Case "date"
                        Dim d As DateTime
                        If Not TryParseDate(v, d) Then Throw ConversionError(v, t)
                        ' The canonical format has no fractional seconds, so milliseconds are
                        ' dropped, where T-SQL's datetime keeps them.
                        Return Canonical(If(t.Base = "date", d.Date, d))
                    Case "guid"
                        Return Guid.Parse(CStr(v).Trim()).ToString().ToUpperInvariant()
                    Case "bin"
                        If TypeOf v Is Byte() Then Return v
                        ' Text becomes UTF-8 bytes, where T-SQL converts nvarchar to its UTF-16
                        ' bytes.
                        Return Text.Encoding.UTF8.GetBytes(Convert.ToString(v, Inv))
                    Case Else
                        Dim s As String
                        Dim d As DateTime
                        If TypeOf v Is Double Then
                            s = FormatDouble(CDbl(v))
                        ElseIf TypeOf v Is Byte() Then
                            s = Text.Encoding.UTF8.GetString(CType(v, Byte()))
                        ElseIf iStyle >= 0 AndAlso TypeOf v Is String AndAlso IsCanonicalDate(CStr(v)) AndAlso TryParseDate(v, d) Then
                            ' Only styles 101, 103, 112 and 23 are formatted; any other T-SQL
                            ' style, such as 104, leaves the canonical text unchanged.
                            Select Case iStyle
                                Case 101 : s = d.ToString("MM/dd/yyyy", Inv)
                                Case 103 : s = d.ToString("dd/MM/yyyy", Inv)
                                Case 112 : s = d.ToString("yyyyMMdd", Inv)
                                Case 23 : s = d.ToString("yyyy-MM-dd", Inv)
                                Case Else : s = CStr(v)
                            End Select
                        Else
                            s = Convert.ToString(v, Inv)
                        End If
                        ' A type with no length, such as plain varchar, has Size -1 and is never
                        ' cut, where T-SQL's CAST and CONVERT cut it at 30 characters; char and
                        ' nchar are not padded with blanks to their length either.
                        If t.Size > 0 AndAlso s.Length > t.Size Then s = s.Substring(0, t.Size)
                        Return s
                End Select
            Catch ex As Exception When bTry
                Return DBNull.Value
            Catch ex As SqlEngineException
                Throw
            Catch ex As Exception
                Throw ConversionError(v, t)
            End Try
        End Function

        ''' <summary>A SQLite storage value read back as the .NET type of its declared T-SQL type.</summary>
        Public Function ToClr(ByVal v As Object, ByVal t As SqlTypeInfo) As Object
            If IsNull(v) Then Return DBNull.Value
            If t.Kind = "text" Then Return If(TypeOf v Is String, v, ConvertTo(v, SqlTypeInfo.Parse("nvarchar")))
            Dim o As Object = ConvertTo(v, t, -1, True)
            If IsNull(o) Then Return DBNull.Value
            Select Case t.Kind
                Case "int" : Return CInt(o)
                Case "bigint" : Return CLng(o)
                Case "bit" : Return CLng(o) <> 0
                Case "dec"
                    Dim dec As Decimal = Math.Round(CDec(CDbl(o)), t.Scale, MidpointRounding.AwayFromZero)
                    Return Decimal.Parse(dec.ToString("F" & t.Scale, Inv), Inv)
                Case "float" : Return CDbl(o)
                Case "date" : Return DateTime.ParseExact(CStr(o), CanonicalFormat, Inv)
                Case "guid" : Return Guid.Parse(CStr(o))
                Case Else : Return o
            End Select
        End Function

        ''' <summary>The T-SQL type of an expression column, from the SQLite storage classes of its values.</summary>
        Public Function TypeOfValues(ByVal values As IEnumerable(Of Object)) As String
            Dim bLong, bBig, bDouble, bText, bBlob As Boolean
            Dim bAllDates As Boolean = True
            For Each v As Object In values
                Select Case True
                    Case IsNull(v)
                    Case TypeOf v Is Long
                        If CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue Then bBig = True Else bLong = True
                    Case TypeOf v Is Double : bDouble = True
                    Case TypeOf v Is Byte() : bBlob = True
                    Case Else
                        bText = True
                        If Not IsCanonicalDate(CStr(v)) Then bAllDates = False
                End Select
            Next
            ' An expression over a date column (MAX, COALESCE, CASE …) reads back as datetime.
            If bText AndAlso bAllDates AndAlso Not (bLong OrElse bBig OrElse bDouble OrElse bBlob) Then Return "datetime"
            If bText OrElse (bBlob AndAlso (bLong OrElse bBig OrElse bDouble)) Then Return "nvarchar"
            If bBlob Then Return "varbinary"
            If bDouble Then Return "float"
            If bBig Then Return "bigint"
            If bLong Then Return "int"
            Return "nvarchar"
        End Function

        ''' <summary>True when two SQLite storage values are the same (numbers by value).</summary>
        Public Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
            If IsNull(a) OrElse IsNull(b) Then Return IsNull(a) AndAlso IsNull(b)
            If (TypeOf a Is Long OrElse TypeOf a Is Double) AndAlso (TypeOf b Is Long OrElse TypeOf b Is Double) Then Return CDbl(a) = CDbl(b)
            If TypeOf a Is String AndAlso TypeOf b Is String Then Return String.Equals(a, b, StringComparison.Ordinal)
            If TypeOf a Is Byte() AndAlso TypeOf b Is Byte() Then Return CType(a, Byte()).SequenceEqual(CType(b, Byte()))
            Return False
        End Function
    End Module

End Namespace
