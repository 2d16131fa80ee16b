' Stand-in for the VistaDB embedded database engine (written from the program's calls):
' the SQLite collation and user functions that carry T-SQL behaviour.
Imports Mono.Data.Sqlite

Namespace VistaDB.Sql

    Friend Module SqlFunctions
        Private mRegistered As Boolean

        ''' <summary>Registers the collation and functions; Mono.Data.Sqlite binds them on every connection opened after.</summary>
        Public Sub Register()
            SyncLock GetType(SqlFunctions)
                If mRegistered Then Return
                For Each t As Type In {GetType(VdbTextCollation), GetType(FnGetDate), GetType(FnNewId), GetType(FnIsNumeric), GetType(FnLen),
                                       GetType(FnPlus), GetType(FnConvert), GetType(FnTryConvert), GetType(FnDateAdd),
                                       GetType(FnNorm), GetType(FnNeedsNorm), GetType(FnSum), GetType(FnYear), GetType(FnMonth)}
                    SqliteFunction.RegisterFunction(t)
                Next
                mRegistered = True
            End SyncLock
        End Sub

        ''' <summary>CONVERT / TRY_CONVERT of (type, value [, style]).</summary>
        Friend Function ConvertArgs(ByVal args() As Object, ByVal bTry As Boolean) As Object
            Return SqlValue.ConvertTo(args(1), SqlTypeInfo.Parse(CStr(args(0))), If(args.Length > 2 AndAlso Not SqlValue.IsNull(args(2)), CInt(args(2)), -1), bTry)
        End Function
    End Module

    ''' <summary>Case- and trailing-blank-insensitive text compare (SQL Server and VistaDB default), date-aware.</summary>
    <SqliteFunction(Name:="VDBTEXT", FuncType:=FunctionType.Collation)>
    Public NotInheritable Class VdbTextCollation
        Inherits SqliteFunction
        Public Overrides Function Compare(ByVal param1 As String, ByVal param2 As String) As Integer
            Return SqlValue.CompareText(param1, param2)
        End Function
    End Class

    ''' <summary>A scalar function whose errors reach SQLite as an error result (an exception may not cross SQLite).</summary>
    Public MustInherit Class VdbScalar
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Try
                Return Calc(args)
            Catch ex As Exception
                Return New Exception(If(TypeOf ex Is SqlEngineException, "[" & CType(ex, SqlEngineException).Number & "] ", "") & ex.Message)
            End Try
        End Function
        Protected MustOverride Function Calc(ByVal args() As Object) As Object
    End Class

    <SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnGetDate
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            ' GETDATE's canonical text has no fractional seconds, so the time is cut to whole
            ' seconds, where T-SQL's GETDATE keeps milliseconds.
            Return SqlValue.Canonical(DateTime.Now)
        End Function
    End Class

    <SqliteFunction(Name:="NEWID", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnNewId
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            Return Guid.NewGuid().ToString().ToUpperInvariant()
        End Function
    End Class

    <SqliteFunction(Name:="ISNUMERIC", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnIsNumeric
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            Return If(SqlValue.IsNumber(args(0)), 1L, 0L)
        End Function
    End Class

    ''' <summary>LEN: length without trailing blanks.</summary>
    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnLen
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            If SqlValue.IsNull(args(0)) Then Return DBNull.Value
            Return CLng(CStr(SqlValue.ConvertTo(args(0), SqlTypeInfo.Parse("nvarchar"))).TrimEnd(" "c).Length)
        End Function
    End Class

    ''' <summary>DATEADD('year'|'month'|'day', n, date); the translator passes the date part as text.</summary>
    <SqliteFunction(Name:="DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnDateAdd
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            If SqlValue.IsNull(args(1)) OrElse SqlValue.IsNull(args(2)) Then Return DBNull.Value
            Dim d As DateTime = CDate(SqlValue.ToClr(args(2), SqlTypeInfo.Parse("datetime")))
            Dim n As Integer = CInt(SqlValue.ToClr(args(1), SqlTypeInfo.Parse("int")))
            ' Only the year, month and day parts and their short forms are accepted; T-SQL's
            ' DATEADD also accepts parts such as hour, minute or week, which give error 155 here.
            Select Case CStr(args(0)).ToLowerInvariant()
                Case "year", "yy", "yyyy" : d = d.AddYears(n)
                Case "month", "mm", "m" : d = d.AddMonths(n)
                Case "day", "dd", "d" : d = d.AddDays(n)
                Case Else : Throw New SqlEngineException("'" & CStr(args(0)) & "' is not a recognized dateadd option.", 155)
            End Select
            Return SqlValue.Canonical(d)
        End Function
    End Class

    ''' <summary>T-SQL "+": numbers add, anything else concatenates; NULL gives NULL.</summary>
    <SqliteFunction(Name:="vdb_plus", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnPlus
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            Dim a As Object = args(0), b As Object = args(1)
            If SqlValue.IsNull(a) OrElse SqlValue.IsNull(b) Then Return DBNull.Value
            Dim bNumA As Boolean = TypeOf a Is Long OrElse TypeOf a Is Double
            Dim bNumB As Boolean = TypeOf b Is Long OrElse TypeOf b Is Double
            If (bNumA OrElse bNumB) AndAlso SqlValue.IsNumber(a) AndAlso SqlValue.IsNumber(b) Then
                If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
                Return CDbl(SqlValue.ConvertTo(a, SqlTypeInfo.Parse("float"))) + CDbl(SqlValue.ConvertTo(b, SqlTypeInfo.Parse("float")))
            End If
            Dim t As SqlTypeInfo = SqlTypeInfo.Parse("nvarchar")
            ' Text that is not a number, joined with a number, is concatenated here, as 'a' + 1
            ' gives 'a1', where T-SQL tries to convert the text to the number's type and fails.
            Return CStr(SqlValue.ConvertTo(a, t)) & CStr(SqlValue.ConvertTo(b, t))
        End Function
    End Class

    ''' <summary>vdb_convert('type', value [, style]): CONVERT / CAST.</summary>
    <SqliteFunction(Name:="vdb_convert", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnConvert
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            Return ConvertArgs(args, False)
        End Function
    End Class

    <SqliteFunction(Name:="vdb_tryconvert", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnTryConvert
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            Return ConvertArgs(args, True)
        End Function
    End Class

    ''' <summary>vdb_norm('declared type', value): the value a typed column stores (used by the write triggers).</summary>
    <SqliteFunction(Name:="vdb_norm", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnNorm
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            Return SqlValue.ConvertTo(args(1), SqlTypeInfo.Parse(CStr(args(0))))
        End Function
    End Class

    <SqliteFunction(Name:="vdb_needsnorm", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnNeedsNorm
        Inherits VdbScalar
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            Return If(SqlValue.SameValue(args(1), SqlValue.ConvertTo(args(1), SqlTypeInfo.Parse(CStr(args(0))))), 0L, 1L)
        End Function
    End Class

    ''' <summary>SUM added up as Decimal, so money totals carry no floating-point noise.</summary>
    <SqliteFunction(Name:="sum", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Public NotInheritable Class FnSum
        Inherits SqliteFunction
        Private Class Total
            Public Value As Decimal
            Public AllInteger As Boolean = True
        End Class
        Public Overrides Sub [Step](ByVal args() As Object, ByVal stepNumber As Integer, ByRef contextData As Object)
            If SqlValue.IsNull(args(0)) Then Return
            If contextData Is Nothing Then contextData = New Total
            Dim t As Total = CType(contextData, Total)
            Dim v As Object = SqlValue.ConvertTo(args(0), SqlTypeInfo.Parse("decimal(38,10)"), -1, True)
            If Not SqlValue.IsNull(v) Then t.Value += CDec(CDbl(v))
            If Not TypeOf args(0) Is Long Then t.AllInteger = False
        End Sub
        Public Overrides Function Final(ByVal contextData As Object) As Object
            If contextData Is Nothing Then Return DBNull.Value
            Dim t As Total = CType(contextData, Total)
            ' Whole-number totals come back as a 64-bit integer and all others as a double, where
            ' T-SQL's SUM gives int for int input, with an overflow error past its range, and
            ' decimal for decimal input.
            If t.AllInteger AndAlso t.Value <= Long.MaxValue AndAlso t.Value >= Long.MinValue Then Return CLng(t.Value)
            Return CDbl(t.Value)
        End Function
    End Class

    ''' <summary>YEAR / MONTH of a date (NULL for NULL).</summary>
    Public MustInherit Class FnDatePart
        Inherits VdbScalar
        Protected MustOverride Function Part(ByVal d As DateTime) As Integer
        Protected Overrides Function Calc(ByVal args() As Object) As Object
            ' Text that is not a date reads as NULL because ToClr is asked to try, so YEAR('abc')
            ' gives NULL where T-SQL raises a conversion error.
            Dim v As Object = SqlValue.ToClr(args(0), SqlTypeInfo.Parse("datetime"))
            Return If(SqlValue.IsNull(v), DBNull.Value, CObj(CLng(Part(CDate(v)))))
        End Function
    End Class

    <SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnYear
        Inherits FnDatePart
        Protected Overrides Function Part(ByVal d As DateTime) As Integer
            Return d.Year
        End Function
    End Class

    <SqliteFunction(Name:="MONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public NotInheritable Class FnMonth
        Inherits FnDatePart
        Protected Overrides Function Part(ByVal d As DateTime) As Integer
            Return d.Month
        End Function
    End Class

End Namespace
