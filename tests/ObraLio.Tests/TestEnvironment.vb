Imports System.IO

' The program keeps its state in shared fields (GlobalVars, My.Settings, modSQLFunctions.License),
' so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Places the tests share: the repository, temporary folders, the SQL Server stand-in (started
''' once, in this process) and the program's local databases built the way its start-up builds
''' them.
''' </summary>
Public Module TestEnvironment
    Private mServer As SqlServerStandIn.TdsServer
    Private miPort As Integer
    Private ReadOnly mLock As New Object

    Public ReadOnly Property RepoRoot As String
        Get
            Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(strDir, "ElveNix.sln"))
                strDir = Path.GetDirectoryName(strDir.TrimEnd("/"c))
            End While
            Return strDir
        End Get
    End Property

    Public Function NewTempDir() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "elvenix-tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    ''' <summary>
    ''' A new, empty database on the SQL Server stand-in, made from src/Database like any database
    ''' the stand-in meets for the first time.
    ''' </summary>
    Public Function NewSqlDatabase(ByVal strPrefix As String) As String
        Return SqlConnectionString(NewSqlDatabaseName(strPrefix))
    End Function

    Public Function NewSqlDatabaseName(ByVal strPrefix As String) As String
        SyncLock mLock
            If mServer Is Nothing Then
                mServer = New SqlServerStandIn.TdsServer
                miPort = mServer.Start(0, NewTempDir(), Path.Combine(RepoRoot, "src", "Database"))
            End If
        End SyncLock
        Return strPrefix & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    Public Function SqlConnectionString(ByVal strDatabase As String) As String
        Return "Server=127.0.0.1," & miPort & ";Database=" & strDatabase & ";Uid=tester;Pwd=tester;Connection Timeout=10;"
    End Function

    Public ReadOnly Property SqlServerPort As Integer
        Get
            Return miPort
        End Get
    End Property

    ''' <summary>
    ''' Points the program at fresh PC.dat / pctmpData.dat files in a new folder and builds them with
    ''' the program's own start-up routines; the licence server setting is the shipped one again.
    ''' </summary>
    Public Sub UseNewLocalDatabases()
        UseLicenceServer()
        ' the program's log (and the partner logo kept beside it) in a folder of this test's own
        With Global.ObraLio.My.MyProject.Application.Log.DefaultFileLogWriter
            .Location = Microsoft.VisualBasic.Logging.LogFileLocation.Custom
            .CustomLocation = NewTempDir()
        End With
        GlobalVars.strRoamPath = Path.Combine(NewTempDir(), "DesktopToolkit")
        Directory.CreateDirectory(GlobalVars.strRoamPath)
        Global.ObraLio.My.MySettings.Default.dsInformationWarehouse = "Data Source=" & GlobalVars.strRoamPath & "\" & Global.ObraLio.My.MySettings.Default.ArchiveDBName
        Global.ObraLio.My.MySettings.Default.dsTmpFile = "Data Source=" & GlobalVars.strRoamPath & "\" & Global.ObraLio.My.MySettings.Default.TmpDBName
        GlobalVars.strGuidForCompanyFile = ""
        CreatePermanantDatabase()
        ExecuteSqlInPermDB("Insert into tblSysparms (ActiveFileGuid, ParmName, ParmValue, ParmDesc) Values('MACHINE','LicenseRoot','PC','Check db is valid for App')", False)
        ServicePacks.CheckForVersionUpdates()
        CreateTempDataBase("default")
    End Sub

    ''' <summary>
    ''' Points the licence server setting (which forms read to make their own LicenseManagement) at a
    ''' test's licence database, as on a licensed machine; without one, back at the shipped value,
    ''' where nothing listens. Every test starts from the shipped value (UseNewLocalDatabases).
    ''' </summary>
    Public Sub UseLicenceServer(Optional ByVal strDsn As String = Nothing)
        Dim oSettings As Global.ObraLio.My.MySettings = Global.ObraLio.My.MySettings.Default
        oSettings("LicenseServerdsn") = If(strDsn, CStr(oSettings.Properties("LicenseServerdsn").DefaultValue))
    End Sub

    ''' <summary>Runs a statement on an ODBC data source of the stand-in, values passed as ODBC parameters.</summary>
    Public Sub RunOdbc(ByVal strConnection As String, ByVal strSql As String, ParamArray oValues As Object())
        Using oConn As New Data.Odbc.OdbcConnection(strConnection)
            oConn.Open()
            Using oCmd As New Data.Odbc.OdbcCommand(strSql, oConn)
                For Each oValue As Object In oValues
                    oCmd.Parameters.AddWithValue("?", oValue)
                Next
                oCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Every node of a tree as its path, e.g. "Income/Revenue/4000 - Sales".</summary>
    Public Function NodePaths(ByVal oNodes As TreeNodeCollection) As List(Of String)
        Dim oList As New List(Of String)
        For Each oNode As TreeNode In oNodes
            oList.Add(oNode.Text)
            oList.AddRange(NodePaths(oNode.Nodes).Select(Function(s) oNode.Text & "/" & s))
        Next
        Return oList
    End Function

    ''' <summary>A grid column's values, row by row, comma-separated (the new-row placeholder left out).</summary>
    Public Function GridColumn(ByVal oGrid As DataGridView, ByVal strColumn As String) As String
        Return String.Join(",", oGrid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(strColumn).Value)))
    End Function

    ''' <summary>
    ''' Runs a form's own handler or method (private ones too), as the control it is wired to would.
    ''' </summary>
    Public Function CallMethod(ByVal oTarget As Object, ByVal strMethod As String, ParamArray oArgs As Object()) As Object
        Dim oMethod As Reflection.MethodInfo = oTarget.GetType.GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).
            First(Function(m) m.Name = strMethod AndAlso m.GetParameters.Length = oArgs.Length)
        Try
            Return oMethod.Invoke(oTarget, oArgs)
        Catch ex As Reflection.TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Reads or sets a field, private ones too.</summary>
    Public Function GetField(ByVal oTarget As Object, ByVal strField As String) As Object
        Return findField(oTarget, strField).GetValue(oTarget)
    End Function

    Public Sub SetField(ByVal oTarget As Object, ByVal strField As String, ByVal oValue As Object)
        findField(oTarget, strField).SetValue(oTarget, oValue)
    End Sub

    Private Function findField(ByVal oTarget As Object, ByVal strField As String) As Reflection.FieldInfo
        Dim oType As Type = oTarget.GetType
        While oType IsNot Nothing
            Dim oField As Reflection.FieldInfo = oType.GetField(strField, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase)
            If oField IsNot Nothing Then Return oField
            oType = oType.BaseType
        End While
        Throw New MissingFieldException(oTarget.GetType.Name, strField)
    End Function

    ''' <summary>
    ''' Runs a job on a thread with a main thread's stack: the ODBC driver's sign-in needs more
    ''' stack than a test thread has once the job's dialogs are open.
    ''' </summary>
    Public Sub RunWithLargeStack(ByVal oJob As Action)
        Dim exFailure As Exception = Nothing
        Dim oThread As New Threading.Thread(Sub()
                                                Try
                                                    oJob()
                                                Catch ex As Exception
                                                    exFailure = ex
                                                End Try
                                            End Sub, 64 * 1024 * 1024)
        oThread.SetApartmentState(Threading.ApartmentState.STA)
        oThread.Start()
        oThread.Join()
        If exFailure IsNot Nothing Then Throw New Exception(exFailure.Message, exFailure)
    End Sub
End Module
