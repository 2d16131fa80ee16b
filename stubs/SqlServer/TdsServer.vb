' Stand-in for SQL Server (see Program.vb): listens on 127.0.0.1, runs each TDS connection on its own
' thread (TdsSession) and keeps one SqlEngineDatabase per database name, created on first use from the
' scripts folder. Requests on one database run one at a time; an open transaction keeps its database
' for its own connection until COMMIT or ROLLBACK.
Public Class TdsServer

    Private mListener As TcpListener
    Private mstrDataDir As String
    Private mstrScriptsDir As String
    Private ReadOnly mDatabases As New Dictionary(Of String, SqlEngineDatabase)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mClients As New List(Of TcpClient)

    ''' <summary>Starts listening on 127.0.0.1:iPort (0 = any free port) and returns the bound port.</summary>
    Public Function Start(ByVal iPort As Integer, ByVal strDataDir As String, ByVal strScriptsDir As String) As Integer
        mstrDataDir = strDataDir
        mstrScriptsDir = strScriptsDir
        Directory.CreateDirectory(strDataDir)
        mListener = New TcpListener(IPAddress.Loopback, iPort)
        mListener.Start()
        Dim oThread As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        oThread.Start()
        Return CType(mListener.LocalEndpoint, IPEndPoint).Port
    End Function

    ''' <summary>Stops listening, drops the open connections and closes the databases.</summary>
    Public Sub [Stop]()
        mListener.Stop()
        SyncLock mClients
            For Each oClient In mClients
                oClient.Close()
            Next
            mClients.Clear()
        End SyncLock
        SyncLock mDatabases
            For Each oDb In mDatabases.Values
                oDb.Close()
            Next
            mDatabases.Clear()
        End SyncLock
    End Sub

    Private Sub AcceptLoop()
        Do
            Dim oClient As TcpClient
            Try
                oClient = mListener.AcceptTcpClient()
            Catch ex As Exception
                Exit Do   ' listener stopped
            End Try
            oClient.NoDelay = True
            SyncLock mClients
                mClients.Add(oClient)
            End SyncLock
            Dim oSession As New TdsSession(Me, oClient)
            Dim oThread As New Thread(AddressOf oSession.Run) With {.IsBackground = True}
            oThread.Start()
        Loop
    End Sub

    Friend Sub Forget(ByVal oClient As TcpClient)
        SyncLock mClients
            mClients.Remove(oClient)
        End SyncLock
    End Sub

    ''' <summary>The database of that name; a new one is made from every *.sql file of the scripts folder.</summary>
    Friend Function OpenDatabase(ByVal strName As String) As SqlEngineDatabase
        SyncLock mDatabases
            Dim oDb As SqlEngineDatabase = Nothing
            If mDatabases.TryGetValue(strName, oDb) Then Return oDb
            Dim strPath As String = Path.Combine(mstrDataDir, strName & ".db")
            Dim bNew As Boolean = Not File.Exists(strPath)
            oDb = New SqlEngineDatabase(strPath)
            If bNew Then
                Dim strFile As String = ""
                Try
                    For Each strFile In Directory.GetFiles(mstrScriptsDir, "*.sql").OrderBy(Function(f) Path.GetFileName(f), StringComparer.Ordinal)
                        For Each strPart In Regex.Split(File.ReadAllText(strFile), "^[ \t]*GO[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                            If strPart.Trim <> "" Then oDb.ExecuteBatch(strPart)
                        Next
                    Next
                Catch ex As Exception
                    oDb.Close()
                    File.Delete(strPath)
                    Throw New Exception("creating database " & strName & " failed in " & Path.GetFileName(strFile) & ": " & ex.Message, ex)
                End Try
            End If
            mDatabases(strName) = oDb
            Return oDb
        End SyncLock
    End Function

End Class
