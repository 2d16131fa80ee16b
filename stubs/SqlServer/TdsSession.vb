' Stand-in for SQL Server (see Program.vb): one client connection. Reads TDS messages (PRELOGIN, LOGIN7,
' SQL batch, RPC, transaction manager, bulk load, attention) and answers each with one reply message.
Friend Class TdsSession

    Private Const PacketSize As Integer = 4096
    Private Shared slLastTranId As Long
    Private ReadOnly mServer As TdsServer
    Private ReadOnly mClient As TcpClient
    Private mStream As NetworkStream
    Private mDb As SqlEngineDatabase
    Private mbInTran As Boolean
    Private mlTranId As Long
    Private mstrBulkTable As String

    Public Sub New(ByVal oServer As TdsServer, ByVal oClient As TcpClient)
        mServer = oServer
        mClient = oClient
    End Sub

    Public Sub Run()
        Try
            mStream = mClient.GetStream()
            Do
                Dim iType, iStatus As Integer
                Dim bData As Byte() = ReadMessage(iType, iStatus)
                If bData Is Nothing Then Exit Do
                ' Only an open transaction is rolled back on a reset here, whereas SQL Server's
                ' connection reset also clears other session state such as temporary tables and
                ' SET options.
                If (iStatus And &H8) <> 0 AndAlso mbInTran Then EndTransaction(False)   ' RESETCONNECTION
                Dim w As New TdsWriter
                Select Case iType
                    Case &H12 : w.Raw(New Byte() {0, 0, &H1A, 0, 6, 1, 0, &H20, 0, 1, 2, 0, &H21, 0, 1, 3, 0, &H22, 0, 0, 4, 0, &H22, 0, 1, &HFF,
                                                  15, 0, 7, &HD0, 0, 0, 2, 0, 0})   ' PRELOGIN: version 15.0.2000, encryption NOT_SUP
                    Case &H10 : Login(bData, w)
                    Case &H1 : Batch(bData, w)
                    Case &H3 : Rpc(bData, w)
                    Case &HE : TransactionRequest(bData, w)
                    Case &H7 : BulkLoad(bData, w)
                    Case &H6 : w.Done(&HFD, &H20, 0, 0)   ' ATTENTION acknowledged
                    Case Else : Exit Do
                End Select
                SendMessage(w.ToArray())
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("SQL Server stand-in: connection dropped: " & ex.ToString())
        Finally
            Try
                If mbInTran Then EndTransaction(False)
            Catch ex As Exception
            End Try
            mClient.Close()
            mServer.Forget(mClient)
        End Try
    End Sub

    Private Function ReadExact(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim iGot As Integer = 0
        While iGot < n
            Dim iRead As Integer = mStream.Read(b, iGot, n - iGot)
            If iRead <= 0 Then Return Nothing
            iGot += iRead
        End While
        Return b
    End Function

    ''' <summary>The payload of one message (its packets up to end-of-message), or Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef iType As Integer, ByRef iStatus As Integer) As Byte()
        Dim ms As New MemoryStream
        Dim bFirst As Boolean = True
        Do
            Dim bHead As Byte() = ReadExact(8)
            If bHead Is Nothing Then Return Nothing
            If bFirst Then iType = bHead(0) : iStatus = bHead(1) : bFirst = False
            Dim iLen As Integer = (CInt(bHead(2)) << 8) Or bHead(3)
            Dim bBody As Byte() = If(iLen > 8, ReadExact(iLen - 8), New Byte() {})
            If bBody Is Nothing Then Return Nothing
            ms.Write(bBody, 0, bBody.Length)
            If (bHead(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    ''' <summary>Sends a reply message (type 0x04) in packets of PacketSize bytes.</summary>
    Private Sub SendMessage(ByVal bPayload As Byte())
        Dim iPos As Integer = 0
        Dim iPacket As Integer = 1
        Do
            Dim iChunk As Integer = Math.Min(PacketSize - 8, bPayload.Length - iPos)
            Dim bLast As Boolean = iPos + iChunk >= bPayload.Length
            Dim bPacket(iChunk + 7) As Byte
            bPacket(0) = 4 : bPacket(1) = If(bLast, 1, 0)
            bPacket(2) = CByte((iChunk + 8) >> 8) : bPacket(3) = CByte((iChunk + 8) And &HFF)
            bPacket(6) = CByte(iPacket And &HFF)
            Array.Copy(bPayload, iPos, bPacket, 8, iChunk)
            mStream.Write(bPacket, 0, bPacket.Length)
            iPos += iChunk : iPacket += 1
            If bLast Then Exit Do
        Loop
    End Sub

    ''' <summary>LOGIN7: any user and password; the database named there is opened (or created).</summary>
    Private Sub Login(ByVal bData As Byte(), ByVal w As TdsWriter)
        Dim iOffset As Integer = BitConverter.ToUInt16(bData, 68)
        Dim iChars As Integer = BitConverter.ToUInt16(bData, 70)
        Dim strDb As String = Encoding.Unicode.GetString(bData, iOffset, iChars * 2)
        ' An empty name falls back to master, while SQL Server uses the login's default database,
        ' which need not be master; here the named database is also created from the scripts when
        ' missing, where SQL Server would fail with error 4060.
        If strDb = "" Then strDb = "master"
        Try
            mDb = mServer.OpenDatabase(strDb)
        Catch ex As Exception
            Console.Error.WriteLine("SQL Server stand-in: " & ex.Message)
            w.ErrorToken(4060, 11, "Cannot open database """ & strDb & """ requested by the login. " & ex.Message)
            w.Done(&HFD, 2, 0, 0)
            Return
        End Try
        w.EnvChange(1, TdsWriter.BVar(strDb), TdsWriter.BVar("master"))
        w.EnvChange(7, New Byte() {5}.Concat(TdsWriter.Collation).ToArray(), New Byte() {0})
        w.LoginAck()
        ' The packet size is always announced as PacketSize, whatever size the client asked for in
        ' LOGIN7, whereas SQL Server normally grants the requested size within its limits.
        w.EnvChange(4, TdsWriter.BVar(CStr(PacketSize)), TdsWriter.BVar(CStr(PacketSize)))
        w.Done(&HFD, 0, 0, 0)
    End Sub

    ''' <summary>Runs a request on this connection's database and writes its results, or the error
    ''' (an ERROR token, after which the connection stays usable).</summary>
    Private Sub Execute(ByVal w As TdsWriter, ByVal bRpc As Boolean, ByVal oWork As Func(Of List(Of SqlStatementResult)), ByVal strWhat As String)
        Try
            Dim wResult As New TdsWriter
            SyncLock mDb
                wResult.Results(oWork(), If(bRpc, &HFF, &HFD), bRpc)
            End SyncLock
            If bRpc Then
                ' The return status is always 0, and no output parameter values are sent back,
                ' whereas SQL Server returns the procedure's RETURN value and the values of
                ' parameters marked as output.
                wResult.U8(&H79) : wResult.I32(0)   ' RETURNSTATUS 0
                wResult.Done(&HFE, 0, &HE0, 0)
            End If
            w.Raw(wResult.ToArray())
        Catch ex As Exception
            WriteError(w, bRpc, ex, strWhat)
        End Try
    End Sub

    Private Shared Sub WriteError(ByVal w As TdsWriter, ByVal bRpc As Boolean, ByVal ex As Exception, ByVal strWhat As String)
        Dim iNumber As Integer = 50000
        If TypeOf ex Is SqlEngineException Then iNumber = DirectCast(ex, SqlEngineException).Number
        Console.Error.WriteLine("SQL Server stand-in: error " & iNumber & ": " & ex.Message & " in: " & Left(strWhat, 300))
        w.ErrorToken(iNumber, 16, ex.Message)
        w.Done(If(bRpc, &HFE, &HFD), 2, 0, 0)
    End Sub

    Private Sub Batch(ByVal bData As Byte(), ByVal w As TdsWriter)
        Dim iHeaders As Integer = BitConverter.ToInt32(bData, 0)
        Dim strSql As String = Encoding.Unicode.GetString(bData, iHeaders, bData.Length - iHeaders)
        ' SqlBulkCopy first asks for the table's columns and collations, then announces "insert bulk".
        Dim oProbe As Match = Regex.Match(strSql, "SET\s+FMTONLY\s+ON\s+select\s+\*\s+from\s+(.+?)\s+SET\s+FMTONLY\s+OFF", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim oInsertBulk As Match = Regex.Match(strSql, "^\s*insert\s+bulk\s+(.+?)\s*\(", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If oProbe.Success Then
            Execute(w, False, Function() BulkCopyMetadata(TableName(oProbe.Groups(1).Value)), strSql)
        ElseIf oInsertBulk.Success Then
            mstrBulkTable = TableName(oInsertBulk.Groups(1).Value)
            w.Done(&HFD, 0, &HF0, 0)
        Else
            Execute(w, False, Function() mDb.ExecuteBatch(strSql), strSql)
        End If
    End Sub

    ''' <summary>The last part of a (possibly bracketed, schema-qualified) table name.</summary>
    Private Shared Function TableName(ByVal strName As String) As String
        Dim strParts As String() = strName.Trim().Split("."c)
        Return strParts(strParts.Length - 1).Trim("["c, "]"c, """"c, " "c)
    End Function

    ''' <summary>The three result sets of SqlBulkCopy's metadata query: @@trancount, the table's columns
    ''' (no rows), and one row per column with its collation name in the fourth column.</summary>
    Private Function BulkCopyMetadata(ByVal strTable As String) As List(Of SqlStatementResult)
        Dim lstCols As List(Of SqlResultColumn) = mDb.TableColumns(strTable)
        If lstCols Is Nothing OrElse lstCols.Count = 0 Then Throw New SqlEngineException("Invalid object name '" & strTable & "'.", 208)
        Dim oTranCount As New SqlStatementResult With {.RecordsAffected = -1,
            .Columns = New List(Of SqlResultColumn) From {New SqlResultColumn With {.Name = "", .SqlType = "int"}},
            .Rows = New List(Of Object()) From {New Object() {If(mbInTran, 1, 0)}}}
        Dim oTable As New SqlStatementResult With {.RecordsAffected = -1, .Columns = lstCols, .Rows = New List(Of Object())}
        Dim oCollations As New SqlStatementResult With {.RecordsAffected = -1, .Rows = New List(Of Object()),
            .Columns = New List(Of SqlResultColumn) From {
                New SqlResultColumn With {.Name = "colid", .SqlType = "int"},
                New SqlResultColumn With {.Name = "name", .SqlType = "nvarchar", .Size = 128},
                New SqlResultColumn With {.Name = "tds_collation_100", .SqlType = "varbinary", .Size = 5},
                New SqlResultColumn With {.Name = "collation_100", .SqlType = "nvarchar", .Size = 128}}}
        ' Every text column is reported with the fixed collation SQL_Latin1_General_CP1_CI_AS and
        ' a null tds_collation_100, whereas SQL Server returns each column's actual collation.
        For i As Integer = 0 To lstCols.Count - 1
            Dim bText As Boolean = LCase(lstCols(i).SqlType) Like "*char" OrElse LCase(lstCols(i).SqlType) Like "*text"
            oCollations.Rows.Add(New Object() {i + 1, lstCols(i).Name, DBNull.Value,
                                               If(bText, CObj("SQL_Latin1_General_CP1_CI_AS"), DBNull.Value)})
        Next
        Return New List(Of SqlStatementResult) From {oTranCount, oTable, oCollations}
    End Function

    ''' <summary>RPC: sp_executesql (statement, declarations, then the named parameters) or a stored
    ''' procedure called by name with named parameters.</summary>
    Private Sub Rpc(ByVal bData As Byte(), ByVal w As TdsWriter)
        Dim strProc As String = ""
        Dim dicParams As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim lstValues As New List(Of Object)
        Try
            Dim r As New TdsReader(bData, BitConverter.ToInt32(bData, 0))
            Dim iNameLen As Integer = r.U16()
            If iNameLen = &HFFFF Then
                Dim iProcId As Integer = r.U16()
                ' Only special procedure id 10 is understood, while TDS also defines ids for other
                ' system procedures such as sp_prepare and sp_execute, which SQL Server accepts
                ' but which get error 2812 here.
                strProc = If(iProcId = 10, "sp_executesql", "procedure id " & iProcId)
            Else
                strProc = r.UniStr(iNameLen)
            End If
            r.U16()   ' option flags
            While Not r.AtEnd
                Dim strName As String = r.UniStr(r.U8())
                r.U8()   ' status flags
                Dim oValue As Object = r.ReadValue(r.ReadTypeInfo())
                lstValues.Add(oValue)
                If strName <> "" Then dicParams(strName) = oValue
            End While
        Catch ex As Exception
            WriteError(w, True, ex, strProc)
            Return
        End Try
        If strProc = "sp_executesql" Then
            Execute(w, True, Function() mDb.ExecuteBatch(CStr(lstValues(0)), dicParams), CStr(lstValues(0)))
        ElseIf strProc.StartsWith("procedure id ") Then
            WriteError(w, True, New SqlEngineException("Could not find stored procedure '" & strProc & "'.", 2812), strProc)
        Else
            Execute(w, True, Function() mDb.ExecuteProcedure(strProc, dicParams), strProc)
        End If
    End Sub

    ''' <summary>Transaction manager request: begin (keeps this database for the connection), commit, rollback.</summary>
    Private Sub TransactionRequest(ByVal bData As Byte(), ByVal w As TdsWriter)
        Dim iRequest As Integer = BitConverter.ToUInt16(bData, BitConverter.ToInt32(bData, 0))
        Try
            Select Case iRequest
                Case 5   ' TM_BEGIN_XACT
                    ' Beginning a transaction holds the lock on the whole database until commit or
                    ' rollback, so other connections to the same database wait, unlike SQL
                    ' Server's finer-grained locking.
                    Monitor.Enter(mDb)
                    Try
                        mDb.BeginTransaction()
                    Catch
                        Monitor.Exit(mDb)
                        Throw
                    End Try
                    mbInTran = True
                    mlTranId = Interlocked.Increment(slLastTranId)
                    w.EnvChange(8, New Byte() {8}.Concat(BitConverter.GetBytes(mlTranId)).ToArray(), New Byte() {0})
                Case 7, 8   ' TM_COMMIT_XACT, TM_ROLLBACK_XACT
                    If Not mbInTran Then Throw New SqlEngineException("The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3902)
                    EndTransaction(iRequest = 7)
                    w.EnvChange(If(iRequest = 7, 9, 10), New Byte() {0}, New Byte() {8}.Concat(BitConverter.GetBytes(mlTranId)).ToArray())
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            WriteError(w, False, ex, "transaction request " & iRequest)
        End Try
    End Sub

    Private Sub EndTransaction(ByVal bCommit As Boolean)
        mbInTran = False
        Try
            If bCommit Then mDb.CommitTransaction() Else mDb.RollbackTransaction()
        Finally
            Monitor.Exit(mDb)
        End Try
    End Sub

    ''' <summary>Bulk load (after "insert bulk"): COLMETADATA, ROW tokens and DONE, inserted through the engine.</summary>
    Private Sub BulkLoad(ByVal bData As Byte(), ByVal w As TdsWriter)
        Execute(w, False, Function()
                              Dim r As New TdsReader(bData, 0)
                              If r.U8() <> &H81 Then Throw New SqlEngineException("Bulk load data has no column metadata.", 4804)
                              Dim lstTypes As New List(Of TdsType)
                              Dim lstNames As New List(Of String)
                              Dim iCols As Integer = r.U16()
                              For i As Integer = 1 To iCols
                                  r.I32() : r.U16()   ' user type, flags
                                  lstTypes.Add(r.ReadTypeInfo())
                                  lstNames.Add(r.UniStr(r.U8()))
                              Next
                              Dim lstRows As New List(Of Object())
                              While Not r.AtEnd AndAlso r.U8() = &HD1
                                  lstRows.Add(lstTypes.Select(Function(t) r.ReadValue(t)).ToArray())
                              End While
                              Dim iCount As Integer = mDb.InsertRows(mstrBulkTable, lstNames, lstRows)
                              Return New List(Of SqlStatementResult) From {New SqlStatementResult With {.RecordsAffected = iCount}}
                          End Function, "bulk load into " & mstrBulkTable)
    End Sub

End Class
