' Stand-in for SQL Server, written from the program's SqlClient calls and the protocol facts in the
' project notes: a small TDS 7.4 server on 127.0.0.1 that runs the T-SQL it receives through the
' shared SQLite engine of stubs/VistaDB (VistaDB.Sql.SqlEngineDatabase), one SQLite file per database.
'
' Command line:  mono SqlServer.exe <port> [dataDir] [scriptsDir]
'   port        TCP port on 127.0.0.1 (0 picks a free one and prints it)
'   dataDir     folder of the database files <dataDir>/<dbname>.db
'               (default: the folder "data" beside SqlServer.exe)
'   scriptsDir  folder of the *.sql files run, in file-name order and split on lines holding only GO,
'               on each database met for the first time
'               (default: src/Database of the repository, found from stubs/SqlServer/bin/<cfg>/net48)
' The database named in the connection string (Database=...) selects the file; any user and password
' are accepted; the server answers PRELOGIN with "encryption not supported", so connection strings
' must not ask for Encrypt=yes.
Public Module Program

    Public Sub Main(ByVal args As String())
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: SqlServer.exe <port> [dataDir] [scriptsDir]")
            Environment.Exit(2)
        End If
        Dim strBase As String = AppDomain.CurrentDomain.BaseDirectory
        Dim strDataDir As String = If(args.Length > 1, args(1), Path.Combine(strBase, "data"))
        Dim strScriptsDir As String = If(args.Length > 2, args(2),
                                         Path.GetFullPath(Path.Combine(strBase, "..", "..", "..", "..", "..", "src", "Database")))
        Dim oServer As New TdsServer
        Dim iPort As Integer = oServer.Start(CInt(args(0)), strDataDir, strScriptsDir)
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & iPort & " (data " & strDataDir & ", scripts " & strScriptsDir & ")")
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
