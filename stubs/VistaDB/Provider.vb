' Stand-in for the VistaDB embedded database engine (written from the program's calls):
' the ADO.NET-style provider classes the program uses, over VistaDB.Sql.SqlEngineDatabase.
Imports System.Data
Imports VistaDB.Diagnostic
Imports VistaDB.Sql

Namespace VistaDB

    ''' <summary>
    ''' Only three of VistaDB's data types are declared in this stub; the library's enum has many
    ''' more.
    ''' </summary>
    Public Enum VistaDBType
        [Char]
        DateTime
        [Decimal]
    End Enum

    Public Enum VistaDBDatabaseOpenMode
        ExclusiveReadWrite
        NonexclusiveReadWrite
    End Enum

End Namespace

Namespace VistaDB.Diagnostic

    Public Class VistaDBException
        Inherits Exception
        Private ReadOnly mErrorId As Integer

        Friend Sub New(ByVal ex As SqlEngineException)
            MyBase.New(ex.Message, ex)
            ' A duplicate key is error 250 to the program.
            mErrorId = If(ex.Number = 2627, 250, ex.Number)
        End Sub

        Public ReadOnly Property ErrorId As Integer
            Get
                Return mErrorId
            End Get
        End Property

        Public ReadOnly Property LevelMessage As String
            Get
                Return Message
            End Get
        End Property

        ''' <summary>Runs f, turning engine errors into VistaDBException.</summary>
        Friend Shared Function Wrap(Of T)(ByVal f As Func(Of T)) As T
            Try
                Return f()
            Catch ex As SqlEngineException
                Throw New VistaDBException(ex)
            End Try
        End Function
    End Class

End Namespace

Namespace VistaDB.Provider

    Public Class VistaDBConnection
        Implements IDisposable
        Private mConnectionString As String = ""
        Private mDb As SqlEngineDatabase

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            mConnectionString = If(connectionString, "")
        End Sub

        ''' <summary>"Data Source=&lt;path&gt;"; backslashes in the path are turned into "/".</summary>
        Public Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                mConnectionString = If(value, "")
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(mDb Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Friend ReadOnly Property Database As SqlEngineDatabase
            Get
                Return mDb
            End Get
        End Property

        Public Sub Open()
            If mDb IsNot Nothing Then Return
            Dim strPath As String = mConnectionString
            ' Only the Data Source keyword is read. Any other connection-string setting, such as
            ' an open mode or password, is ignored, unlike VistaDB, which applies them.
            For Each strPart As String In mConnectionString.Split(";"c)
                Dim iEq As Integer = strPart.IndexOf("="c)
                If iEq > 0 AndAlso strPart.Substring(0, iEq).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then strPath = strPart.Substring(iEq + 1).Trim()
            Next
            mDb = VistaDBException.Wrap(Function() New SqlEngineDatabase(strPath, True))
        End Sub

        ''' <summary>CREATE DATABASE: creates the file and attaches this connection to it.</summary>
        Friend Sub Attach(ByVal strPath As String)
            Close()
            mConnectionString = "Data Source=" & strPath
            mDb = VistaDBException.Wrap(Function() New SqlEngineDatabase(strPath, False))
        End Sub

        Public Sub Close()
            If mDb Is Nothing Then Return
            mDb.Close()
            mDb = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class VistaDBParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class VistaDBParameterCollection
        Private ReadOnly mList As New List(Of VistaDBParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As VistaDBParameter
            Dim p As New VistaDBParameter With {.ParameterName = parameterName, .Value = value}
            mList.Add(p)
            Return p
        End Function

        ''' <summary>
        ''' The type argument is dropped and the parameter starts as DBNull, whereas VistaDB's Add
        ''' records the given type on the new parameter.
        ''' </summary>
        Public Function Add(ByVal parameterName As String, ByVal type As VistaDBType) As VistaDBParameter
            Return AddWithValue(parameterName, DBNull.Value)
        End Function

        Public Sub Clear()
            mList.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal parameterName As String) As VistaDBParameter
            Get
                Dim p As VistaDBParameter = mList.FirstOrDefault(Function(x) String.Equals(x.ParameterName.TrimStart("@"c), parameterName.TrimStart("@"c), StringComparison.OrdinalIgnoreCase))
                If p Is Nothing Then Throw New IndexOutOfRangeException("Parameter '" & parameterName & "' not found in the collection.")
                Return p
            End Get
        End Property

        Friend Function ToDictionary() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each p As VistaDBParameter In mList
                d(p.ParameterName.TrimStart("@"c)) = p.Value
            Next
            Return d
        End Function
    End Class

    Public Class VistaDBCommand
        Implements IDisposable
        Private ReadOnly mParameters As New VistaDBParameterCollection

        Public Property Connection As VistaDBConnection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandType = CommandType.Text

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As VistaDBConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public ReadOnly Property Parameters As VistaDBParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        ''' <summary>Rows changed by the statements (1 for a one-row insert); -1 when none changed rows.</summary>
        Public Function ExecuteNonQuery() As Integer
            Dim n As Integer = -1
            For Each r As SqlStatementResult In Execute()
                If r.RecordsAffected >= 0 Then n = Math.Max(n, 0) + r.RecordsAffected
            Next
            Return n
        End Function

        Public Function ExecuteReader() As VistaDBDataReader
            Return New VistaDBDataReader(Execute().FirstOrDefault(Function(r) r.Columns IsNot Nothing))
        End Function

        Friend Function Execute() As List(Of SqlStatementResult)
            Dim toks As List(Of Tok) = TSqlTranslator.Tokenize(CommandText)
            If toks.Count > 2 AndAlso toks(0).IsWord("CREATE") AndAlso toks(1).IsWord("DATABASE") Then
                Connection.Attach(toks(2).Text)
                Return New List(Of SqlStatementResult)
            End If
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
            Dim db As SqlEngineDatabase = Connection.Database
            Dim params As Dictionary(Of String, Object) = mParameters.ToDictionary()
            If CommandType = CommandType.StoredProcedure Then Return VistaDBException.Wrap(Function() db.ExecuteProcedure(CommandText, params))
            Return VistaDBException.Wrap(Function() db.ExecuteBatch(CommandText, params))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Reads the first result set of a command (already fetched in full).</summary>
    Public Class VistaDBDataReader
        Implements IDisposable
        Private ReadOnly mResult As SqlStatementResult
        Private mRow As Integer = -1
        Private mClosed As Boolean

        Friend Sub New(ByVal result As SqlStatementResult)
            mResult = result
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mResult IsNot Nothing AndAlso mResult.Rows.Count > 0
            End Get
        End Property

        Public Function Read() As Boolean
            If mResult Is Nothing OrElse mClosed Then Return False
            mRow += 1
            Return mRow < mResult.Rows.Count
        End Function

        Public ReadOnly Property FieldCount As Integer
            Get
                Return If(mResult Is Nothing, 0, mResult.Columns.Count)
            End Get
        End Property

        Public Function GetOrdinal(ByVal name As String) As Integer
            Dim i As Integer = If(mResult Is Nothing, -1, mResult.Columns.FindIndex(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)))
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return i
        End Function

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return mResult.Rows(mRow)(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Item(GetOrdinal(name))
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return mClosed
            End Get
        End Property

        Public Sub Close()
            mClosed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class VistaDBDataAdapter
        Private ReadOnly mSql As String
        Private ReadOnly mConnection As VistaDBConnection

        Public Sub New(ByVal selectCommandText As String, ByVal connection As VistaDBConnection)
            mSql = selectCommandText
            mConnection = connection
        End Sub

        ''' <summary>One DataTable per result set ("Table", "Table1", …), columns typed by their declared types.</summary>
        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Dim bOpened As Boolean = mConnection.State = ConnectionState.Closed
            If bOpened Then mConnection.Open()
            Dim results As List(Of SqlStatementResult)
            Try
                results = New VistaDBCommand(mSql, mConnection).Execute()
            Finally
                If bOpened Then mConnection.Close()
            End Try
            Dim n As Integer = 0
            For Each r As SqlStatementResult In results.Where(Function(x) x.Columns IsNot Nothing)
                Dim dt As New DataTable(If(dataSet.Tables.Count = 0, "Table", "Table" & dataSet.Tables.Count))
                For i As Integer = 0 To r.Columns.Count - 1
                    Dim strName As String = If(r.Columns(i).Name <> "", r.Columns(i).Name, "Column" & (i + 1))
                    Dim strUnique As String = strName
                    Dim k As Integer = 0
                    While dt.Columns.Contains(strUnique)
                        k += 1
                        strUnique = strName & k
                    End While
                    Dim col As DataColumn = dt.Columns.Add(strUnique, SqlTypeInfo.Parse(r.Columns(i).SqlType).ClrType())
                    If col.DataType Is GetType(DateTime) Then col.DateTimeMode = DataSetDateTime.Unspecified
                Next
                dt.BeginLoadData()
                For Each row As Object() In r.Rows
                    dt.LoadDataRow(row, True)
                Next
                dt.EndLoadData()
                dataSet.Tables.Add(dt)
                n += r.Rows.Count
            Next
            Return n
        End Function
    End Class

End Namespace
