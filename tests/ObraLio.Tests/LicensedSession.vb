Imports System.Data.SqlClient

''' <summary>
''' What a licensed start leaves set, made for a test behind the licence check: new local
''' databases, a licence database and the partner's GLX, CYTEZA and ERR repositories on the SQL
''' Server stand-in, a customer owning this machine's computer licence, its partner's settings and
''' servers, and the program's License and PartnerSettings pointed at them.
''' </summary>
Public Class LicensedSession
    Public Const PartnerId As Integer = 5
    Public Const CustomerId As Integer = 1
    Public ReadOnly LicenseDsn As String
    Public ReadOnly GlxDsn As String
    Public ReadOnly CytezaDsn As String
    Public ReadOnly ErrDsn As String
    Public ReadOnly License As LicenseManagement
    Public ReadOnly PartnerSettings As PartnerSettings

    ''' <param name="bIsPartner">the customer is the partner itself (partnerid set), else a customer the partner assigned</param>
    Public Sub New(Optional ByVal bIsPartner As Boolean = False, Optional ByVal bCytezaOnly As Boolean = False)
        UseNewLocalDatabases()
        GlobalVars.strEnv = "Prod"
        LicenseDsn = NewSqlDatabase("lic")
        Dim strGlx As String = NewSqlDatabaseName("glx"), strCyt As String = NewSqlDatabaseName("cyt"), strErr As String = NewSqlDatabaseName("err")
        GlxDsn = SqlConnectionString(strGlx) : CytezaDsn = SqlConnectionString(strCyt) : ErrDsn = SqlConnectionString(strErr)

        License = New LicenseManagement With {.strLicenseServerdsn = LicenseDsn}
        modSQLFunctions.License = License
        Run(LicenseDsn, "Insert into tblCustomers (Customerid, CompanyName, PartnerID, AssignedByPartnerID, Consultantid, CustomerSince, BetaOnly) values (@id, 'Test Customer', @partner, @assigned, 0, GETDATE(), 0)",
            New SqlParameter("@id", CustomerId), New SqlParameter("@partner", If(bIsPartner, CObj(PartnerId), DBNull.Value)), New SqlParameter("@assigned", PartnerId))
        AddLicence(License.MachineGUID, "Computer", "test-machine", "C")
        Run(LicenseDsn, "Insert into tblPartnerPCdata (PartnerId, NametoShow, logoimagename, GLXFormHeader, GLXFormLabel, glxdatabase, glxPushahabyDefault, cytezaRepositorydsn, cytezaAutoLoadModel, " &
            "ahashowmnuNewModel, ahashowmnuDefineNewSource, ahashowmnuManagehierarchy, ahashowmnuOpenFromFile, errRepositorydsn, MinAppVersion, SummaryLevel, ahaonly, glxRDFmodeltoLoadwithQBCOA) " &
            "values (@partner, 'Test Partner', '', 'GLX Header', 'GLX Label', 'GLXDB', 1, 'CYTDB', 0, 1, 1, 1, 1, 'ERRDB', '', 'Detail', @only, 'CYTEZARollupDef')",
            New SqlParameter("@partner", PartnerId), New SqlParameter("@only", bCytezaOnly))
        Dim oSecurity As New SecurityManagement
        For Each strServer As String() In {New String() {"GLXDB", "GLX", strGlx}, New String() {"CYTDB", "CYTEZA", strCyt}, New String() {"ERRDB", "ERR", strErr}}
            Run(LicenseDsn, "Insert into SQLServers (DSNName, ServerName, Port, DefaultDatabase, ServerType, OEMType, UserName, pword, PartnerId, ServerDestination, istrusted, ShowAsDestination) " &
                "values (@dsn, '127.0.0.1', @port, @db, 'PROD', @oem, 'tester', @pword, @partner, 'SQL', 0, 1)",
                New SqlParameter("@dsn", strServer(0)), New SqlParameter("@port", CStr(SqlServerPort)), New SqlParameter("@db", strServer(2)),
                New SqlParameter("@oem", strServer(1)), New SqlParameter("@pword", oSecurity.EncryptData("tester")), New SqlParameter("@partner", PartnerId))
        Next
        PartnerSettings = New PartnerSettings(LicenseDsn, PartnerId)
    End Sub

    ''' <summary>A licence of the customer, given by the partner, for a module on a computer or company file.</summary>
    Public Sub AddLicence(ByVal strGuid As String, ByVal strModule As String, ByVal strName As String, ByVal strType As String)
        Run(LicenseDsn, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, DateCreated, PartnerId, isBeingTransferred) values (@guid, @module, @name, @type, @id, GETDATE(), @partner, 0)",
            New SqlParameter("@guid", strGuid), New SqlParameter("@module", strModule), New SqlParameter("@name", strName), New SqlParameter("@type", strType),
            New SqlParameter("@id", CustomerId), New SqlParameter("@partner", PartnerId))
    End Sub

    Public Shared Sub Run(ByVal strDsn As String, ByVal strSql As String, ParamArray oParams As SqlParameter())
        Using oConn As New SqlConnection(strDsn)
            oConn.Open()
            Using oCmd As New SqlCommand(strSql, oConn)
                oCmd.Parameters.AddRange(oParams)
                oCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Shared Function Query(ByVal strDsn As String, ByVal strSql As String) As DataTable
        Return getDatabaseRecordsSQL(strDsn, strSql)
    End Function

    ''' <summary>
    ''' The main window as a licensed start leaves it, customer and partner read from the licence
    ''' (not shown: its Load runs the real start-up); the default instance is the one the
    ''' program's forms reach as MyMainForm.
    ''' </summary>
    Public Function NewMainWindow(Optional ByVal bDefaultInstance As Boolean = False) As MyMainForm
        Dim oMain As MyMainForm = If(bDefaultInstance, DefaultMainWindow(), New MyMainForm)
        oMain.License = License
        oMain.lPartnerSettings = PartnerSettings
        oMain.iCustId = License.GetCustomerId()
        oMain.iPartnerId = License.getPartnerId(License.MachineGUID)
        SetField(oMain, "CYTEZAMgmt", New CYTEZAManagement(PartnerSettings, "default"))
        SetField(oMain, "frmisInitized", True)
        Return oMain
    End Function

    Public Shared Function DefaultMainWindow() As MyMainForm
        Dim oForms As Object = GetType(MyMainForm).Assembly.GetType("ObraLio.My.MyProject").GetProperty("Forms", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(oForms.GetType.GetProperty("MyMainForm").GetValue(oForms), MyMainForm)
    End Function
End Class
