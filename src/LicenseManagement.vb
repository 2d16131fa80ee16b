Imports System.Data.SqlClient

''' <summary>
''' This computer's licence as the licence server holds it: the customer behind the machine GUID,
''' its partner and consultant, and the licence rows that activation and registration write. Every
''' call goes to the database named by strLicenseServerdsn.
''' </summary>
Public Class LicenseManagement

    ''' <summary>
    ''' Cached machine GUID, where "" means not yet read; MachineGUID fills it, and
    ''' RefreshLicenseCache and addNewUser overwrite it with a GUID they were given.
    ''' </summary>
    Private mstrMachineGUID As String = ""
    ''' <summary>
    ''' False until RefreshLicenseCache completes; saveComputerLicense sets it back to False, so the
    ''' next customer getter reloads from the licence server.
    ''' </summary>
    Private mbCacheLoaded As Boolean = False
    ''' <summary>
    ''' Customer fields are reset to 0 or "" on each completed refresh and stay so when the GUID has
    ''' no computer licence.
    ''' </summary>
    Private miCustomerId As Integer = 0
    Private mstrCustomerName As String = ""
    Private miAssignedByPartnerId As Integer = 0
    ''' <summary>
    ''' Logins and module uses wait here until they reach their server, so an unreachable server
    ''' only delays them until the next sync.
    ''' </summary>
    Private Shared mLoginCache As New List(Of String())
    ''' <summary>
    ''' Each entry holds machine GUID, module id, name and the time of the call, so a delayed sync
    ''' still writes the original access time.
    ''' </summary>
    Private Shared mAccessCache As New List(Of Object())

    ''' <summary>
    ''' Read from the settings when the instance is created; every query in this class uses it
    ''' except the module access and error syncs, which take the error repository.
    ''' </summary>
    Public Property strLicenseServerdsn As String = My.Settings.LicenseServerdsn

    ''' <summary>
    ''' Read from tblSysParms (MACHINE, MACHINEGUID) in PC.dat; the first start makes a new GUID and
    ''' keeps it there.
    ''' </summary>
    Public ReadOnly Property MachineGUID As String
        Get
            ' A stored value of "" is treated like a missing one, so a new GUID is made and saved.
            If mstrMachineGUID = "" Then
                mstrMachineGUID = GetSysParm("MACHINEGUID", "MACHINE", "", False)
                If mstrMachineGUID = "" Then
                    ' Default Guid format: 36 characters with hyphens.
                    mstrMachineGUID = Guid.NewGuid.ToString
                    ' Saved right away so later starts and other instances read the same GUID
                    ' instead of making another.
                    UpdateSysParms("MACHINE", "MACHINEGUID", mstrMachineGUID, "Computer licence GUID")
                End If
            End If
            Return mstrMachineGUID
        End Get
    End Property

    ''' <summary>
    ''' Runs the caller's SQL text unchanged against the licence server and returns its rows.
    ''' </summary>
    Public Function getDtUsageData(ByVal strSql As String, ByVal strUsage As String) As DataTable
        Return getDatabaseRecordsSQL(strLicenseServerdsn, strSql)
    End Function

    ''' <summary>
    ''' Returns whatever ExecuteNonQuerySql_inMSSQL returns for the statement run on the licence
    ''' server.
    ''' </summary>
    Public Function ExecuteNonQuerySql_dtUsage(ByVal strSql As String) As Integer
        Return ExecuteNonQuerySql_inMSSQL(strSql, strLicenseServerdsn, True)
    End Function

    ''' <summary>
    ''' Reloads the customer that owns the computer licence (GUIDType 'C') of strMachineGuid.
    ''' </summary>
    Public Sub RefreshLicenseCache(ByVal bisInternetValid As Boolean, ByVal strMachineGuid As String)
        ' Offline, nothing changes, not even mbCacheLoaded, so the getters return the current
        ' fields and try again on each call.
        If Not bisInternetValid Then Exit Sub
        Try
            ' Queried before the fields are cleared, so a failing query (caught below) keeps the
            ' previous values and the loaded flag.
            Dim dtCustomer As DataTable = getMachineCustomer(strMachineGuid)
            miCustomerId = 0
            mstrCustomerName = ""
            miAssignedByPartnerId = 0
            ' Only the first row is used if the GUID has several computer licence rows.
            If dtCustomer.Rows.Count > 0 Then
                miCustomerId = CInt(dtCustomer.Rows(0)("customerid"))
                mstrCustomerName = dtCustomer.Rows(0)("companyname").ToString
                ' toInteger turns a NULL AssignedByPartnerID into 0.
                miAssignedByPartnerId = toInteger(dtCustomer.Rows(0)("AssignedByPartnerID"))
            End If
            ' An empty argument keeps the cached GUID instead of blanking it.
            If strMachineGuid <> "" Then mstrMachineGUID = strMachineGuid
            ' Set even when no row matched, so an unlicensed machine is not queried again until
            ' saveComputerLicense clears the flag.
            mbCacheLoaded = True
        Catch ex As Exception
            writeOutToLog(ex, False, "Error in RefreshLicenseCache")
        End Try
    End Sub

    Public Function GetCustomerId() As Integer
        ' Arguments are evaluated before the call, so MachineGUID may create and store a new GUID
        ' even while offline.
        If Not mbCacheLoaded Then RefreshLicenseCache(GlobalVars.isInternetValid, MachineGUID)
        Return miCustomerId
    End Function

    Public Function GetCustomerName() As String
        If Not mbCacheLoaded Then RefreshLicenseCache(GlobalVars.isInternetValid, MachineGUID)
        Return mstrCustomerName
    End Function

    ''' <summary>
    ''' The partner that assigned this computer's customer; a partner is assigned to itself.
    ''' </summary>
    Public Function getCustomersPartnerId() As Integer
        ' Same lazy load as GetCustomerId; 0 when the machine has no licence or is offline before
        ' the first load.
        If Not mbCacheLoaded Then RefreshLicenseCache(GlobalVars.isInternetValid, MachineGUID)
        Return miAssignedByPartnerId
    End Function

    ''' <summary>
    ''' The partner whose settings apply to the machine: the customer's own partner id when the
    ''' customer is a partner, else the partner that assigned it; 0 when unknown.
    ''' </summary>
    Public Function getPartnerId(ByVal strMachineGuid As String) As Integer
        Try
            Dim dtCustomer As DataTable = getMachineCustomer(strMachineGuid)
            ' A machine without a computer licence row has no partner.
            If dtCustomer.Rows.Count = 0 Then Return 0
            ' Example: partnerid 7 with AssignedByPartnerID 3 gives 7; partnerid NULL with
            ' AssignedByPartnerID 3 gives 3.
            If toInteger(dtCustomer.Rows(0)("partnerid")) <> 0 Then Return toInteger(dtCustomer.Rows(0)("partnerid"))
            Return toInteger(dtCustomer.Rows(0)("AssignedByPartnerID"))
        Catch ex As Exception
            writeOutToLog(ex, False, "Error in getPartnerId")
            Return 0
        End Try
    End Function

    Public Function isPartner(ByVal strMachineGuid As String) As Boolean
        Try
            Dim dtCustomer As DataTable = getMachineCustomer(strMachineGuid)
            ' AndAlso keeps row 0 from being read when no licence row exists.
            Return dtCustomer.Rows.Count > 0 AndAlso toInteger(dtCustomer.Rows(0)("partnerid")) <> 0
        Catch ex As Exception
            writeOutToLog(ex, False, "Error in isPartner")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Partner 1 is the administrator (frmPartnerMaint, frmSQLServers treat it so).
    ''' </summary>
    Public Function isUserAdmin(ByVal iCustId As Integer) As Boolean
        ' getCustomerValue gives 0 for an unknown customer or a failed read, so those are never
        ' admin.
        Return getCustomerValue(iCustId, "partnerid") = 1
    End Function

    Public Function GetConsultantId(ByVal iCustId As Integer) As Integer
        ' A NULL consultantid reads as 0, which isConsultant treats as not a consultant.
        Return getCustomerValue(iCustId, "consultantid")
    End Function

    Public Function isConsultant(ByVal iCustId As Integer) As Boolean
        Return GetConsultantId(iCustId) <> 0
    End Function

    ''' <summary>
    ''' Number of computer licences already held by the machine GUID; 0 means it is free.
    ''' </summary>
    Public Function verifyCustomerGUID(ByVal strMachineGuid As String) As Integer
        ' Counts only computer rows (GUIDType 'C'); module licence rows sharing the GUID are not
        ' counted.
        Return CInt(ExecuteSqlScalar(strLicenseServerdsn, "Select count(*) from tblCustomerLicenses where LicenseGuid = @guid and GUIDType = 'C'",
                                     New List(Of SqlParameter) From {New SqlParameter("@guid", strMachineGuid)}))
    End Function

    ''' <summary>
    ''' Creates the customer (or takes the existing one given by strCustId) and its computer licence.
    ''' Returns the customer id, -1 when the machine GUID is already licensed, -2 on a failure and
    ''' -3 when strCustId names no customer.
    ''' </summary>
    Public Function addNewUser(ByVal strCustId As String, ByVal strMachineGuid As String, ByVal strContactName As String, ByVal strEmail As String,
                               ByVal strCompanyName As String, ByVal strPartnerId As String, ByVal bisTrial As Boolean) As Integer
        Try
            ' Checked before anything is written, so an already licensed GUID creates no customer
            ' row.
            If verifyCustomerGUID(strMachineGuid) <> 0 Then Return -1
            ' An empty or non-numeric strCustId becomes 0 and takes the new-customer branch.
            Dim iNewCustId As Integer = toInteger(strCustId)
            If iNewCustId <> 0 Then
                If getParameterizedRecordsSQL(strLicenseServerdsn, "Select customerid from tblCustomers where customerid = @custid",
                                              New List(Of SqlParameter) From {New SqlParameter("@custid", iNewCustId)}).Rows.Count = 0 Then Return -3
            Else
                ' Next id is the highest plus one, and 1 on an empty table. Example: highest 41
                ' gives 42.
                iNewCustId = CInt(ExecuteSqlScalar(strLicenseServerdsn, "Select isnull(max(customerid),0) + 1 from tblCustomers", Nothing))
                ' New customers start with consultantid 0, betaOnly from bisTrial, and a NULL
                ' AssignedByPartnerID when strPartnerId is 0 or empty.
                ExecuteNonQuery(strLicenseServerdsn, "Insert into tblCustomers (customerid, companyname, ContactName, ContactEmail, AssignedByPartnerID, consultantid, CustomerSince, betaOnly) " &
                                "values (@custid, @company, @contact, @email, @partner, 0, @since, @beta)",
                                New List(Of SqlParameter) From {New SqlParameter("@custid", iNewCustId), New SqlParameter("@company", strCompanyName),
                                    New SqlParameter("@contact", strContactName), New SqlParameter("@email", strEmail),
                                    New SqlParameter("@partner", nullIfZero(strPartnerId)), New SqlParameter("@since", Now), New SqlParameter("@beta", bisTrial)})
            End If
            ' Must be set first: saveComputerLicense reads MachineGUID, which now returns
            ' strMachineGuid instead of the stored one.
            mstrMachineGUID = strMachineGuid
            ' A failed licence save reports -2, but a customer inserted above stays in
            ' tblCustomers.
            If Not saveComputerLicense(iNewCustId, strPartnerId) Then Return -2
            Return iNewCustId
        Catch ex As Exception
            writeOutToLog(ex, False, "Error in addNewUser")
            Return -2
        End Try
    End Function

    ''' <summary>
    ''' Makes sure this computer's licence row (ModuleID Computer, GUIDType C) belongs to the customer.
    ''' </summary>
    Public Function saveComputerLicense(ByVal strCustomerId As Object, ByVal strPartnerId As Object) As Boolean
        Try
            ' One parameter list serves both statements; the update uses only @custid, @partner
            ' and @guid, so machine name and creation date keep their first values.
            Dim params As New List(Of SqlParameter) From {New SqlParameter("@guid", MachineGUID), New SqlParameter("@custid", toInteger(strCustomerId)),
                                                          New SqlParameter("@partner", nullIfZero(strPartnerId)), New SqlParameter("@machine", Environment.MachineName),
                                                          New SqlParameter("@created", Now)}
            ' Inserts when the GUID has no computer row, else moves every computer row of the GUID
            ' to the customer and partner.
            If verifyCustomerGUID(MachineGUID) = 0 Then
                ExecuteNonQuery(strLicenseServerdsn, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, DateCreated, PartnerId, isBeingTransferred) " &
                                "values (@guid, 'Computer', @machine, 'C', @custid, @created, @partner, 0)", params)
            Else
                ExecuteNonQuery(strLicenseServerdsn, "Update tblCustomerLicenses set Customerid = @custid, PartnerId = @partner where LicenseGuid = @guid and GUIDType = 'C'", params)
            End If
            ' Forces the next customer getter to read the new owner.
            mbCacheLoaded = False
            Return True
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in saveComputerLicense")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Marks the activation code used; strSqlAppend carries the caller's extra ", Notes = '…'" text.
    ''' </summary>
    Public Function updateActivationCode(ByVal strLicGuid As String, ByVal strCustomerId As Object, ByVal strActivationCode As String, ByVal strSqlAppend As String) As Boolean
        Try
            ' The stored code is compared as 36-character text, and the entered code is trimmed,
            ' so only the hyphenated form with stray spaces removed matches.
            Dim iRows As Integer = ExecuteNonQuery(strLicenseServerdsn, "Update tblPartnerLicenses set CustomerID = @custid, LicenseGuid = @licguid, ActivationDate = @actdate" & strSqlAppend &
                                                   " where convert(nvarchar(36), ActivationCode) = @code",
                                                   New List(Of SqlParameter) From {New SqlParameter("@custid", toInteger(strCustomerId)), New SqlParameter("@licguid", strLicGuid),
                                                       New SqlParameter("@actdate", Now), New SqlParameter("@code", Trim(strActivationCode))})
            ' Success means exactly one row changed; an unknown code gives 0 rows and False, and
            ' two or more rows also give False although they stay updated.
            Return iRows = 1
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in updateActivationCode")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Always inserts, with no count check like saveComputerLicense, and leaves the customer cache
    ''' untouched.
    ''' </summary>
    Public Function saveModuleLicense(ByVal strLicGuid As String, ByVal strLicName As String, ByVal strModuleId As String, ByVal strGuidType As String,
                                      ByVal strCustomerId As Object, ByVal strPartnerId As Object) As Boolean
        Try
            ExecuteNonQuery(strLicenseServerdsn, "Insert into tblCustomerLicenses (LicenseGuid, ModuleID, QBCompanyName_machinename, GUIDType, Customerid, DateCreated, PartnerId, isBeingTransferred) " &
                            "values (@guid, @module, @name, @type, @custid, @created, @partner, 0)",
                            New List(Of SqlParameter) From {New SqlParameter("@guid", strLicGuid), New SqlParameter("@module", strModuleId), New SqlParameter("@name", strLicName),
                                New SqlParameter("@type", strGuidType), New SqlParameter("@custid", toInteger(strCustomerId)), New SqlParameter("@created", Now),
                                New SqlParameter("@partner", nullIfZero(strPartnerId))})
            Return True
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in saveModuleLicense")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The computer licence rows of a licence GUID, for importing it on another machine.
    ''' </summary>
    Public Function getLicenseGUID(ByVal strLicense As String) As DataTable
        ' Trim lets a pasted GUID with surrounding spaces still match.
        Return getParameterizedRecordsSQL(strLicenseServerdsn, "Select * from tblCustomerLicenses where LicenseGuid = @guid and GUIDType = 'C'",
                                          New List(Of SqlParameter) From {New SqlParameter("@guid", Trim(strLicense))})
    End Function

    ''' <summary>
    ''' Records the company file this machine works on in tblaccess (MACHINE at start-up).
    ''' </summary>
    Public Sub CaptureLoginAccess()
        ' Stays "" when the lookup fails or finds nothing, and the login is still queued with that
        ' empty name.
        Dim strCompany As String = ""
        Try
            ' For the MACHINE entry the customer's name stands in for a company name.
            If getActiveGuid() = "MACHINE" Then
                strCompany = GetCustomerName()
            Else
                ' Other GUIDs take their company name from tblFilesInUse in the local information
                ' warehouse database.
                Using cn As New VistaDB.Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
                    cn.Open()
                    Using cmd As New VistaDB.Provider.VistaDBCommand("Select CompanyName from tblFilesInUse where ActiveFileGUID = @guid", cn)
                        cmd.Parameters.AddWithValue("@guid", getActiveGuid())
                        Using rdrFile As VistaDB.Provider.VistaDBDataReader = cmd.ExecuteReader()
                            ' Only the first matching row is read.
                            If rdrFile.Read() Then strCompany = rdrFile("CompanyName").ToString
                        End Using
                    End Using
                End Using
            End If
        Catch ex As Exception
            writeOutToLog(ex, False, "Error in CaptureLoginAccess")
        End Try
        ' Queued after the lookup whether it worked or not; getActiveGuid is called again here.
        mLoginCache.Add({MachineGUID, getActiveGuid(), strCompany})
        ' The sync sends the whole queue, including logins left over from earlier failed or
        ' offline attempts.
        syncSQLoginCache(GlobalVars.isInternetValid)
    End Sub

    Public Sub syncSQLoginCache(ByVal bisInternetValid As Boolean)
        If Not bisInternetValid Then Exit Sub
        ' ToArray takes a snapshot, so entries can be removed from the list inside the loop.
        For Each strLogin As String() In mLoginCache.ToArray
            Try
                ' A machine and file pair is written only once; repeat logins insert nothing but
                ' still leave the queue.
                ExecuteNonQuery(strLicenseServerdsn, "Insert into tblaccess (machineGUID, activefileguid, companyname) Select @machine, @file, @company " &
                                "where not exists (select 1 from tblaccess where machineGUID = @machine and activefileguid = @file)",
                                New List(Of SqlParameter) From {New SqlParameter("@machine", strLogin(0)), New SqlParameter("@file", strLogin(1)), New SqlParameter("@company", strLogin(2))})
                ' Removed only after its insert returned without an exception.
                mLoginCache.Remove(strLogin)
            Catch ex As Exception
                writeOutToLog(ex, False, "Error in syncSQLoginCache")
                ' Stops at the first failure, keeping that entry and all later ones queued in
                ' order for the next sync.
                Exit For
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Records the use of a module in the partner's error repository (tblModuleAccess).
    ''' </summary>
    Public Sub CaptureModuleAccess(ByVal strModuleId As String, ByVal strName As String, ByVal strErrRepository As String)
        ' Queued even offline or without a repository, with the time taken now rather than at
        ' sync.
        mAccessCache.Add({MachineGUID, strModuleId, strName, Now})
        syncSQLAccessCache(GlobalVars.isInternetValid, strErrRepository)
    End Sub

    Public Sub syncSQLAccessCache(ByVal bisInternetValid As Boolean, ByVal strErrRepository As String)
        ' With no repository the entries stay queued rather than being dropped.
        If Not bisInternetValid Or strErrRepository = "" Then Exit Sub
        For Each oAccess As Object() In mAccessCache.ToArray
            Try
                ' No existence check: every queued use becomes its own row.
                ExecuteNonQuery(strErrRepository, "Insert into tblModuleAccess (MachineGuid, ModuleId, CompanyName, AccessDate) values (@machine, @module, @company, @date)",
                                New List(Of SqlParameter) From {New SqlParameter("@machine", oAccess(0)), New SqlParameter("@module", oAccess(1)),
                                    New SqlParameter("@company", oAccess(2)), New SqlParameter("@date", oAccess(3))})
                mAccessCache.Remove(oAccess)
            Catch ex As Exception
                writeOutToLog(ex, False, "Error in syncSQLAccessCache")
                ' As in the login sync, later entries stay queued after a failure.
                Exit For
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Moves the errors kept in PC.dat's tblErrors to the partner's error repository.
    ''' </summary>
    Public Sub syncSQLErrorsCache(ByVal bisInternetValid As Boolean, ByVal strErrRepository As String)
        If Not bisInternetValid Or strErrRepository = "" Then Exit Sub
        Try
            ' The whole local table is read into memory before anything is sent.
            Dim dtErrors As DataTable = getDatabaseRecords("Select MachineGuid, ErrorLogdate, ErrorMsg from tblErrors", My.Settings.dsInformationWarehouse)
            For Each drError As DataRow In dtErrors.Rows
                ExecuteNonQuery(strErrRepository, "Insert into tblErrors (MachineGuid, ErrorLogdate, ErrorMsg, Product) values (@machine, @date, @msg, 'ElveNix')",
                                New List(Of SqlParameter) From {New SqlParameter("@machine", drError("MachineGuid").ToString), New SqlParameter("@date", drError("ErrorLogdate")),
                                    New SqlParameter("@msg", drError("ErrorMsg").ToString)})
            Next
            ' Deletes only after every row was sent; an exception part-way skips it, so the whole
            ' table is sent again on the next sync.
            If dtErrors.Rows.Count > 0 Then ExecuteSqlInPermDB("Delete from tblErrors", False)
        Catch ex As Exception
            writeOutToLog(ex, False, "Error in syncSQLErrorsCache")
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing GUID is sent as "", which matches no licence, so callers see an empty table.
    ''' </summary>
    Private Function getMachineCustomer(ByVal strMachineGuid As String) As DataTable
        Return getParameterizedRecordsSQL(strLicenseServerdsn, "Select c.customerid, c.companyname, c.partnerid, c.AssignedByPartnerID, c.consultantid from tblCustomerLicenses cl " &
                                          "inner join tblCustomers c on c.customerid = cl.Customerid where cl.LicenseGuid = @guid and cl.GUIDType = 'C'",
                                          New List(Of SqlParameter) From {New SqlParameter("@guid", If(strMachineGuid, ""))})
    End Function

    ''' <summary>
    ''' strColumn becomes part of the SQL text, so it must be a plain column name of tblCustomers.
    ''' </summary>
    Private Function getCustomerValue(ByVal iCustId As Integer, ByVal strColumn As String) As Integer
        Try
            Dim dtCustomer As DataTable = getParameterizedRecordsSQL(strLicenseServerdsn, "Select " & strColumn & " from tblCustomers where customerid = @custid",
                                                                     New List(Of SqlParameter) From {New SqlParameter("@custid", iCustId)})
            If dtCustomer.Rows.Count = 0 Then Return 0
            ' Reads the single selected column; NULL or non-numeric gives 0.
            Return toInteger(dtCustomer.Rows(0)(0))
        Catch ex As Exception
            writeOutToLog(ex, False, "Error reading tblCustomers." & strColumn)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Nothing, DBNull and non-numeric values give 0. Numeric text is rounded by CInt, so "3.6"
    ''' gives 4 and "2.5" gives 2, and a value beyond the Integer range throws an OverflowException.
    ''' </summary>
    Private Shared Function toInteger(ByVal oValue As Object) As Integer
        If oValue Is Nothing OrElse IsDBNull(oValue) OrElse Not IsNumeric(oValue) Then Return 0
        Return CInt(oValue)
    End Function

    ''' <summary>
    ''' Turns 0, empty or non-numeric ids into DBNull so the column is stored as NULL; "7" becomes
    ''' 7.
    ''' </summary>
    Private Shared Function nullIfZero(ByVal oValue As Object) As Object
        If toInteger(oValue) = 0 Then Return DBNull.Value
        Return toInteger(oValue)
    End Function
End Class
