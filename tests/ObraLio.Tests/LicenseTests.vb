Imports System.Data.SqlClient

''' <summary>
''' LicenseManagement and PartnerSettings against a licence database seeded on the SQL Server
''' stand-in (the shipped licence server always refuses).
''' </summary>
Public Class LicenseTests

    ''' <summary>
    ''' Customer 1 is seeded with PartnerID null and AssignedByPartnerID 5, so both partner lookups
    ''' are expected to give 5 while the partner, admin and consultant checks all answer False.
    ''' </summary>
    <Fact>
    Public Sub LicensedMachineFindsItsCustomerPartnerAndRepositories()
        Dim oSession As New LicensedSession()
        Dim oLicense As LicenseManagement = oSession.License
        Assert.Equal(LicensedSession.CustomerId, oLicense.GetCustomerId())
        Assert.Equal("Test Customer", oLicense.GetCustomerName())
        Assert.Equal(LicensedSession.PartnerId, oLicense.getPartnerId(oLicense.MachineGUID))
        Assert.Equal(LicensedSession.PartnerId, oLicense.getCustomersPartnerId())
        Assert.False(oLicense.isPartner(oLicense.MachineGUID))
        Assert.False(oLicense.isUserAdmin(LicensedSession.CustomerId))
        Assert.False(oLicense.isConsultant(LicensedSession.CustomerId))
        ' the repositories' passwords were stored encrypted and reach the stand-in decrypted
        Assert.True(oSession.PartnerSettings.isSuccessFulSetup)
        ' verifySQLConnection gives 0 when the connection string built from the decrypted server
        ' rows opens; an unreachable server gives -99 instead.
        Assert.Equal(0, verifySQLConnection(oSession.PartnerSettings.glxRepositoryConnectionString))
        Assert.Contains(oSession.CytezaDsn.Split(";"c)(1), oSession.PartnerSettings.cytezaRepositoryConnectionString)
        ' an unknown machine has no customer and no partner
        Assert.Equal(0, oLicense.getPartnerId(Guid.NewGuid.ToString))
    End Sub

    <Fact>
    Public Sub PartnerOneIsTheAdministratorAndConsultantsAreMarked()
        ' With bIsPartner the customer row carries PartnerID 5, which makes this machine a
        ' partner's without making its customer the administrator.
        Dim oSession As New LicensedSession(bIsPartner:=True)
        Assert.True(oSession.License.isPartner(oSession.License.MachineGUID))
        Assert.False(oSession.License.isUserAdmin(LicensedSession.CustomerId))
        ' This update has no WHERE, so it changes every customer row; customer 1 is the only one
        ' seeded. PartnerID 1 is what makes isUserAdmin answer True.
        LicensedSession.Run(oSession.LicenseDsn, "Update tblCustomers set PartnerID = 1, Consultantid = 3")
        Assert.True(oSession.License.isUserAdmin(LicensedSession.CustomerId))
        Assert.Equal(3, oSession.License.GetConsultantId(LicensedSession.CustomerId))
        Assert.Equal(1, oSession.License.getPartnerId(oSession.License.MachineGUID))
    End Sub

    <Fact>
    Public Sub MachineGuidIsMadeOnceAndKeptInPcDat()
        ' Fresh local databases mean no MACHINEGUID parameter exists until the first
        ' LicenseManagement is built.
        UseNewLocalDatabases()
        Dim strGuid As String = New LicenseManagement().MachineGUID
        Assert.True(Guid.TryParse(strGuid, Nothing))
        ' A second instance gives back the same value, and the value is the one stored under
        ' MACHINE in PC.dat, so the guid is not made again.
        Assert.Equal(strGuid, New LicenseManagement().MachineGUID)
        Assert.Equal(strGuid, GetSysParm("MACHINEGUID", "MACHINE"))
    End Sub

    <Fact>
    Public Sub RegistrationAndActivationWriteTheLicenceRows()
        Dim oSession As New LicensedSession()
        Dim oLicense As New LicenseManagement With {.strLicenseServerdsn = oSession.LicenseDsn}
        ' this machine is already registered; a new machine gets a new customer and computer licence
        Assert.Equal(-1, oLicense.addNewUser("0", oLicense.MachineGUID, "Ann", "ann@example.com", "Ann Co", "5", False))
        ' A new machine has no computer licence yet, so verifyCustomerGUID gives 0. addNewUser
        ' refuses the unknown customer id 77 with -3.
        Dim strNewMachine As String = Guid.NewGuid.ToString
        Assert.Equal(0, oLicense.verifyCustomerGUID(strNewMachine))
        Assert.Equal(-3, oLicense.addNewUser("77", strNewMachine, "Ann", "ann@example.com", "Ann Co", "5", False))
        ' With customer id "0" a new customer is made, here 2 because only customer 1 is seeded.
        ' The last argument True is stored as BetaOnly.
        Dim iNewCustomer As Integer = oLicense.addNewUser("0", strNewMachine, "Ann", "ann@example.com", "Ann Co", "5", True)
        Assert.Equal(LicensedSession.CustomerId + 1, iNewCustomer)
        Assert.Equal(1, oLicense.verifyCustomerGUID(strNewMachine))
        Dim dtCustomer As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select CompanyName, AssignedByPartnerID, BetaOnly from tblCustomers where Customerid = " & iNewCustomer)
        Assert.Equal("Ann Co", dtCustomer.Rows(0)("CompanyName"))
        Assert.True(CBool(dtCustomer.Rows(0)("BetaOnly")))

        ' an activation code is used once: it gets the customer and licence, the module licence is added
        LicensedSession.Run(oSession.LicenseDsn, "Insert into tblPartnerLicenses (ActivationCode, PartnerId, ModuleId, GuidType) values ('6F9619FF-8B86-D011-B42D-00C04FC964FF', 5, '16', 'U')")
        ' The code was stored in upper case and is matched here in lower case. The last argument
        ' is added to the update, which sets Notes. A code that matches no row gives False.
        Assert.True(oLicense.updateActivationCode("FILE-1", iNewCustomer, "6f9619ff-8b86-d011-b42d-00c04fc964ff", ", Notes = 'moved'"))
        Assert.False(oLicense.updateActivationCode("FILE-1", iNewCustomer, Guid.NewGuid.ToString, ""))
        Assert.True(oLicense.saveModuleLicense("FILE-1", "Upload Co", "16", "U", iNewCustomer, 5))
        ' No ORDER BY is needed because only one partner licence row exists.
        Dim dtCode As DataTable = LicensedSession.Query(oSession.LicenseDsn, "Select CustomerID, LicenseGuid, Notes, ActivationDate from tblPartnerLicenses")
        Assert.Equal(iNewCustomer, CInt(dtCode.Rows(0)("CustomerID")))
        Assert.Equal("moved", dtCode.Rows(0)("Notes"))
        Assert.False(IsDBNull(dtCode.Rows(0)("ActivationDate")))
        Assert.Equal(1, LicensedSession.Query(oSession.LicenseDsn, "Select * from tblCustomerLicenses where LicenseGuid = 'FILE-1' and ModuleID = '16' and GUIDType = 'U'").Rows.Count)
    End Sub
End Class
