' Stand-in for SQL Server (see Program.vb): the TDS 7.4 token format, as far as Mono's SqlClient needs it.
' TdsWriter builds the server's tokens and encodes result sets by SqlResultColumn.SqlType;
' TdsReader decodes the type info and values of RPC parameters and bulk-load rows.

Friend Class TdsWriter

    ' LCID 0x0409, flags 0xD0 (ignore case, accents, width, kana), sort id 0x34 = SQL_Latin1_General_CP1_CI_AS
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly mStream As New MemoryStream

    Public Function ToArray() As Byte()
        Return mStream.ToArray()
    End Function

    Public Sub Raw(ByVal b As Byte())
        mStream.Write(b, 0, b.Length)
    End Sub

    Public Sub U8(ByVal i As Integer)
        mStream.WriteByte(CByte(i And &HFF))
    End Sub

    Public Sub U16(ByVal i As Integer)
        U8(i) : U8(i >> 8)
    End Sub

    Public Sub I32(ByVal i As Integer)
        Raw(BitConverter.GetBytes(i))
    End Sub

    Public Sub I64(ByVal l As Long)
        Raw(BitConverter.GetBytes(l))
    End Sub

    Public Sub BVarChar(ByVal s As String)
        U8(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub USVarChar(ByVal s As String)
        U16(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token whose body is preceded by its length (u16).</summary>
    Private Sub Token(ByVal iToken As Integer, ByVal body As TdsWriter)
        Dim b As Byte() = body.ToArray()
        U8(iToken) : U16(b.Length) : Raw(b)
    End Sub

    ''' <summary>ENVCHANGE; the values are given with their length prefix.</summary>
    Public Sub EnvChange(ByVal iType As Integer, ByVal bNew As Byte(), ByVal bOld As Byte())
        Dim w As New TdsWriter
        w.U8(iType) : w.Raw(bNew) : w.Raw(bOld)
        Token(&HE3, w)
    End Sub

    Public Shared Function BVar(ByVal s As String) As Byte()
        Dim w As New TdsWriter
        w.BVarChar(s)
        Return w.ToArray()
    End Function

    Public Sub LoginAck()
        Dim w As New TdsWriter
        ' The login acknowledgement always carries the same TDS version, program name and server
        ' version bytes, whereas SQL Server reports its own name and build.
        w.U8(1) : w.Raw(New Byte() {&H74, 0, 0, 4}) : w.BVarChar("SQL Server stand-in") : w.Raw(New Byte() {15, 0, &H7, &HD0})
        Token(&HAD, w)
    End Sub

    Public Sub ErrorToken(ByVal iNumber As Integer, ByVal iClass As Integer, ByVal strMessage As String)
        Dim w As New TdsWriter
        ' State, server name, procedure name and line number are fixed for every error (1,
        ' "localhost", empty, 1), unlike SQL Server, which reports the state, server, procedure
        ' and line where the error arose.
        w.I32(iNumber) : w.U8(1) : w.U8(iClass) : w.USVarChar(strMessage) : w.BVarChar("localhost") : w.BVarChar("") : w.I32(1)
        Token(&HAA, w)
    End Sub

    ''' <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF).</summary>
    Public Sub Done(ByVal iToken As Integer, ByVal iStatus As Integer, ByVal iCurCmd As Integer, ByVal lCount As Long)
        U8(iToken) : U16(iStatus) : U16(iCurCmd) : I64(lCount)
    End Sub

    ''' <summary>The statements' result sets and DONE tokens; the last DONE has no MORE bit unless bMoreAfter.</summary>
    Public Sub Results(ByVal lstResults As List(Of SqlStatementResult), ByVal iDoneToken As Integer, ByVal bMoreAfter As Boolean)
        If lstResults Is Nothing OrElse lstResults.Count = 0 Then
            Done(iDoneToken, If(bMoreAfter, 1, 0), 0, 0)
            Return
        End If
        For i As Integer = 0 To lstResults.Count - 1
            Dim oRes As SqlStatementResult = lstResults(i)
            Dim iMore As Integer = If(bMoreAfter OrElse i < lstResults.Count - 1, 1, 0)
            If oRes.Columns IsNot Nothing AndAlso oRes.Columns.Count > 0 Then
                Dim lstRows As List(Of Object()) = If(oRes.Rows, New List(Of Object()))
                ResultSet(oRes.Columns, lstRows)
                ' Row counts carry one of two fixed command codes, 0xC1 after a result set and
                ' 0xC3 otherwise, whatever the statement was, while SQL Server reports the kind of
                ' statement that actually ran.
                Done(iDoneToken, iMore Or &H10, &HC1, lstRows.Count)
            ElseIf oRes.RecordsAffected >= 0 Then
                Done(iDoneToken, iMore Or &H10, &HC3, oRes.RecordsAffected)
            Else
                Done(iDoneToken, iMore, &HC3, 0)
            End If
        Next
    End Sub

    ' Column kinds: int (INTN), bit (BITN), dec (DECIMALN), flt (FLTN), dt (DATETIMN), guid, bin (BIGVARBIN), str (NVARCHAR)
    Private Shared Function KindOf(ByVal strSqlType As String, ByRef iLen As Integer) As String
        ' Several declared types go out as a different TDS type than SQL Server would use. Money
        ' and smallmoney are sent as DECIMALN, date, smalldatetime and datetime2 as 8-byte
        ' DATETIMN, and real as 8-byte FLTN. Varchar, char, text and any unknown type are sent as
        ' NVARCHAR. SQL Server sends MONEYN, DATEN or DATETIME2N, 4-byte floats for real, and
        ' BIGVARCHAR, BIGCHAR or TEXT for single-byte strings.
        Select Case LCase(Trim(strSqlType))
            Case "int", "integer" : iLen = 4 : Return "int"
            Case "bigint" : iLen = 8 : Return "int"
            Case "smallint" : iLen = 2 : Return "int"
            Case "tinyint" : iLen = 1 : Return "int"
            Case "bit" : Return "bit"
            Case "decimal", "numeric", "money", "smallmoney" : Return "dec"
            Case "float", "real" : Return "flt"
            Case "datetime", "date", "smalldatetime", "datetime2" : Return "dt"
            Case "uniqueidentifier" : Return "guid"
            Case "varbinary", "binary", "image", "timestamp", "rowversion" : Return "bin"
            Case Else : Return "str"
        End Select
    End Function

    ''' <summary>A value as the .NET type of its column kind; throws when it has no such form.</summary>
    Private Shared Function Coerce(ByVal strKind As String, ByVal v As Object) As Object
        Select Case strKind
            Case "int" : Return Convert.ToInt64(v, Inv)
            Case "bit"
                If TypeOf v Is String AndAlso (Trim(v) = "0" OrElse Trim(v) = "1") Then Return Trim(v) = "1"
                Return Convert.ToBoolean(v, Inv)
            Case "dec" : Return Convert.ToDecimal(v, Inv)
            Case "flt" : Return Convert.ToDouble(v, Inv)
            Case "dt" : Return If(TypeOf v Is DateTime, v, DateTime.Parse(CStr(v), Inv))
            Case "guid"
                If TypeOf v Is Guid Then Return v
                If TypeOf v Is Byte() Then Return New Guid(DirectCast(v, Byte()))
                Return New Guid(Trim(CStr(v)))
            Case "bin" : Return DirectCast(v, Byte())
            Case Else : Return Convert.ToString(v, Inv)
        End Select
    End Function

    ''' <summary>COLMETADATA and one ROW per row. Every column is sent nullable (a non-nullable INTN would be
    ''' read as fixed INT4); a column whose values do not fit its declared type is sent as nvarchar.</summary>
    Public Sub ResultSet(ByVal lstCols As List(Of SqlResultColumn), ByVal lstRows As List(Of Object()))
        Dim n As Integer = lstCols.Count
        Dim strKinds(n - 1) As String, iLens(n - 1) As Integer, iPrecs(n - 1) As Integer, iScales(n - 1) As Integer
        Dim lstData As List(Of Object()) = lstRows.Select(Function(r) DirectCast(r.Clone(), Object())).ToList()
        For i As Integer = 0 To n - 1
            Dim oCol As SqlResultColumn = lstCols(i)
            strKinds(i) = KindOf(oCol.SqlType, iLens(i))
            Try
                For Each r In lstData
                    If Not IsNull(r(i)) Then r(i) = Coerce(strKinds(i), r(i))
                Next
            Catch ex As Exception
                strKinds(i) = "str"
                For j As Integer = 0 To lstData.Count - 1
                    If Not IsNull(lstRows(j)(i)) Then lstData(j)(i) = Convert.ToString(lstRows(j)(i), Inv)
                Next
            End Try
            Dim iCol As Integer = i
            Dim lstVals As List(Of Object) = lstData.Select(Function(r) r(iCol)).Where(Function(v) Not IsNull(v)).ToList()
            Select Case strKinds(i)
                Case "int"
                    Dim lMin As Long = If(iLens(i) = 1, 0, If(iLens(i) = 2, Short.MinValue, Integer.MinValue))
                    Dim lMax As Long = If(iLens(i) = 1, 255, If(iLens(i) = 2, Short.MaxValue, Integer.MaxValue))
                    If iLens(i) < 8 AndAlso lstVals.Any(Function(v) CLng(v) > lMax OrElse CLng(v) < lMin) Then iLens(i) = 8
                Case "dec"
                    If oCol.Precision >= 1 AndAlso oCol.Precision <= 38 Then
                        iPrecs(i) = oCol.Precision : iScales(i) = Math.Min(oCol.Scale, 28)
                    ElseIf LCase(oCol.SqlType).EndsWith("money") Then
                        iPrecs(i) = 19 : iScales(i) = 4
                    Else
                        iPrecs(i) = 38
                        iScales(i) = lstVals.Select(Function(v) (Decimal.GetBits(CDec(v))(3) >> 16) And &HFF).DefaultIfEmpty(0).Max()
                    End If
                    Dim iDigits As Integer = iPrecs(i) - iScales(i)
                    If iDigits <= 28 Then
                        Dim dLimit As Decimal = Decimal.Parse("1" & New String("0"c, iDigits), Inv)
                        Dim iScale As Integer = iScales(i)
                        If lstVals.Any(Function(v) Math.Abs(Math.Round(CDec(v), iScale, MidpointRounding.AwayFromZero)) >= dLimit) Then iPrecs(i) = 38
                    End If
                Case "str"
                    Dim iChars As Integer = lstVals.Select(Function(v) CStr(v).Length).DefaultIfEmpty(0).Max()
                    Dim bMax As Boolean = oCol.Size < 0 OrElse "text ntext xml".Split(" "c).Contains(LCase(oCol.SqlType)) OrElse iChars > 4000
                    iLens(i) = If(bMax, &HFFFF, 2 * Math.Max(1, Math.Min(4000, Math.Max(iChars, If(oCol.Size > 0, oCol.Size, 4000)))))
                Case "bin"
                    Dim iBytes As Integer = lstVals.Select(Function(v) DirectCast(v, Byte()).Length).DefaultIfEmpty(0).Max()
                    Dim bMax As Boolean = oCol.Size < 0 OrElse LCase(oCol.SqlType) = "image" OrElse iBytes > 8000
                    iLens(i) = If(bMax, &HFFFF, Math.Max(1, Math.Min(8000, Math.Max(iBytes, If(oCol.Size > 0, oCol.Size, 8000)))))
            End Select
        Next

        U8(&H81) : U16(n)
        For i As Integer = 0 To n - 1
            I32(0) : U16(&H9)   ' user type; flags: nullable, updatability unknown
            Select Case strKinds(i)
                Case "int" : U8(&H26) : U8(iLens(i))
                Case "bit" : U8(&H68) : U8(1)
                Case "dec" : U8(&H6A) : U8(17) : U8(iPrecs(i)) : U8(iScales(i))
                Case "flt" : U8(&H6D) : U8(8)
                Case "dt" : U8(&H6F) : U8(8)
                Case "guid" : U8(&H24) : U8(16)
                Case "bin" : U8(&HA5) : U16(iLens(i))
                ' Every string column gets the same fixed collation, unlike SQL Server, which
                ' sends each column's own collation.
                Case Else : U8(&HE7) : U16(iLens(i)) : Raw(Collation)
            End Select
            BVarChar(If(lstCols(i).Name, ""))
        Next
        For Each r In lstData
            U8(&HD1)
            For i As Integer = 0 To n - 1
                WriteValue(strKinds(i), iLens(i), iScales(i), r(i))
            Next
        Next
    End Sub

    Private Shared Function IsNull(ByVal v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    Private Sub WriteValue(ByVal strKind As String, ByVal iLen As Integer, ByVal iScale As Integer, ByVal v As Object)
        If IsNull(v) Then
            If strKind = "str" OrElse strKind = "bin" Then
                If iLen = &HFFFF Then I64(-1) Else U16(&HFFFF)
            Else
                U8(0)
            End If
            Return
        End If
        Select Case strKind
            Case "int"
                U8(iLen) : mStream.Write(BitConverter.GetBytes(CLng(v)), 0, iLen)
            Case "bit"
                U8(1) : U8(If(CBool(v), 1, 0))
            Case "flt"
                U8(8) : Raw(BitConverter.GetBytes(CDbl(v)))
            Case "dt"
                Dim dtValue As DateTime = CDate(v)
                Dim iDays As Integer = (dtValue.Date - New DateTime(1900, 1, 1)).Days
                Dim lTicks As Long = CLng(Math.Round(dtValue.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                If lTicks >= 300L * 86400 Then iDays += 1 : lTicks = 0
                U8(8) : I32(iDays) : I32(CInt(lTicks))
            Case "guid"
                U8(16) : Raw(DirectCast(v, Guid).ToByteArray())
            Case "dec"
                ' round to the column's scale, then add a zero of that scale so the mantissa has exactly that scale
                Dim dValue As Decimal = Math.Round(CDec(v), iScale, MidpointRounding.AwayFromZero) + New Decimal(0, 0, 0, False, CByte(iScale))
                Dim iBits As Integer() = Decimal.GetBits(dValue)
                U8(17) : U8(If(dValue < 0, 0, 1)) : I32(iBits(0)) : I32(iBits(1)) : I32(iBits(2)) : I32(0)
            Case "bin"
                Varying(DirectCast(v, Byte()), iLen = &HFFFF)
            Case Else
                Varying(Encoding.Unicode.GetBytes(CStr(v)), iLen = &HFFFF)
        End Select
    End Sub

    Private Sub Varying(ByVal b As Byte(), ByVal bPlp As Boolean)
        If bPlp Then
            I64(b.Length)
            If b.Length > 0 Then I32(b.Length) : Raw(b)
            I32(0)
        Else
            U16(b.Length) : Raw(b)
        End If
    End Sub

End Class

''' <summary>A TDS TYPE_INFO: type id, max length, precision and scale.</summary>
Friend Class TdsType
    Public Id As Integer
    Public MaxLen As Integer
    Public Precision As Integer
    Public Scale As Integer
End Class

Friend Class TdsReader

    Private ReadOnly mb As Byte()
    Public Pos As Integer

    Public Sub New(ByVal b As Byte(), ByVal iPos As Integer)
        mb = b
        Pos = iPos
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= mb.Length
        End Get
    End Property

    Public Function U8() As Integer
        Pos += 1
        Return mb(Pos - 1)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return mb(Pos - 2) Or (CInt(mb(Pos - 1)) << 8)
    End Function

    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(mb, Pos - 4)
    End Function

    Public Function Take(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(mb, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    Public Function UniStr(ByVal iChars As Integer) As String
        Return Encoding.Unicode.GetString(Take(iChars * 2))
    End Function

    Public Function ReadTypeInfo() As TdsType
        Dim t As New TdsType With {.Id = U8()}
        Select Case t.Id
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : t.MaxLen = U8()     ' INTN BITN FLTN MONEYN DATETIMN GUID
            Case &H6A, &H6C : t.MaxLen = U8() : t.Precision = U8() : t.Scale = U8()   ' DECIMALN NUMERICN
            Case &H28                                                     ' DATEN
            Case &H29, &H2A, &H2B : t.Scale = U8()                        ' TIMEN DATETIME2N DATETIMEOFFSETN
            Case &HE7, &HEF, &HA7, &HAF : t.MaxLen = U16() : Take(5)      ' NVARCHAR NCHAR BIGVARCHAR BIGCHAR + collation
            Case &HA5, &HAD : t.MaxLen = U16()                            ' BIGVARBIN BIGBINARY
            ' Any other type id is refused here, such as fixed-length INT4 or the TEXT and NTEXT
            ' types, though SQL Server accepts them in RPC parameters and bulk loads.
            Case Else : Throw New SqlEngineException("The SQL Server stand-in does not take TDS type 0x" & Hex(t.Id) & ".", 50000)
        End Select
        Return t
    End Function

    Private Function ReadPlp() As Byte()
        Dim lTotal As Long = BitConverter.ToInt64(Take(8), 0)
        If lTotal = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim iChunk As Integer = I32()
            If iChunk = 0 Then Exit Do
            ms.Write(mb, Pos, iChunk)
            Pos += iChunk
        Loop
        Return ms.ToArray()
    End Function

    ''' <summary>Time of day from the scaled count of a TIMEN / DATETIME2N / DATETIMEOFFSETN value.</summary>
    Private Shared Function TimeTicks(ByVal b As Byte(), ByVal iLen As Integer, ByVal iScale As Integer) As Long
        Dim lValue As Long = 0
        For i As Integer = iLen - 1 To 0 Step -1
            lValue = (lValue << 8) Or b(i)
        Next
        Return lValue * CLng(10 ^ (7 - iScale))
    End Function

    Private Shared Function DateOf(ByVal b As Byte(), ByVal iAt As Integer) As DateTime
        Return New DateTime(1, 1, 1).AddDays(b(iAt) Or (CInt(b(iAt + 1)) << 8) Or (CInt(b(iAt + 2)) << 16))
    End Function

    ''' <summary>One value of that type: String, Integer, Long, Boolean, Double, Decimal, DateTime, Guid, Byte() or DBNull.</summary>
    Public Function ReadValue(ByVal t As TdsType) As Object
        Select Case t.Id
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim b As Byte()
                If t.MaxLen = &HFFFF Then
                    b = ReadPlp()
                Else
                    Dim iLen As Integer = U16()
                    b = If(iLen = &HFFFF, Nothing, Take(iLen))
                End If
                If b Is Nothing Then Return DBNull.Value
                Select Case t.Id
                    Case &HE7, &HEF : Return Encoding.Unicode.GetString(b)
                    Case &HA7, &HAF : Return Encoding.GetEncoding(1252).GetString(b)
                    Case Else : Return b
                End Select
        End Select
        Dim n As Integer = U8()
        If n = 0 Then Return DBNull.Value
        Dim v As Byte() = Take(n)
        Select Case t.Id
            Case &H26
                Select Case n
                    Case 1 : Return CInt(v(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(v, 0))
                    Case 4 : Return BitConverter.ToInt32(v, 0)
                    Case Else : Return BitConverter.ToInt64(v, 0)
                End Select
            Case &H68 : Return v(0) <> 0
            Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
            Case &H6E
                If n = 4 Then Return BitConverter.ToInt32(v, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000D
            Case &H6F
                If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddTicks(CLng(Math.Round(BitConverter.ToUInt32(v, 4) * TimeSpan.TicksPerSecond / 300.0)))
            Case &H24 : Return New Guid(v)
            Case &H6A, &H6C
                Dim b(16) As Byte
                Array.Copy(v, b, n)
                Return New Decimal(BitConverter.ToInt32(b, 1), BitConverter.ToInt32(b, 5), BitConverter.ToInt32(b, 9), b(0) = 0, CByte(t.Scale))
            Case &H28 : Return DateOf(v, 0)
            Case &H29 : Return New TimeSpan(TimeTicks(v, n, t.Scale)).ToString()
            Case &H2A : Return DateOf(v, n - 3).AddTicks(TimeTicks(v, n - 3, t.Scale))
            Case Else   ' DATETIMEOFFSETN: UTC time and date, then the offset in minutes
                Return DateOf(v, n - 5).AddTicks(TimeTicks(v, n - 5, t.Scale)).AddMinutes(BitConverter.ToInt16(v, n - 2))
        End Select
    End Function

End Class
