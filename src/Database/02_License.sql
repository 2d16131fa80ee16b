-- Makes a new licence database: customers, their licences, partners' activation codes, modules,
-- consultants, partner settings and servers, versions, release notes and help texts, with the
-- view and procedure the program calls on them. It is the plainest schema the program's own
-- statements imply. Seed rows are only those every licence database needs (the modules the
-- program knows and the help it asks for); customers, licences and partners are not seeded.

CREATE TABLE tblCustomers (
    Customerid int NOT NULL PRIMARY KEY,
    CompanyName nvarchar(255) NULL,
    ContactName nvarchar(255) NULL,
    ContactEmail nvarchar(255) NULL,
    PartnerID int NULL,
    AssignedByPartnerID int NULL,
    Consultantid int NULL DEFAULT 0,
    CustomerSince datetime NULL DEFAULT GETDATE(),
    BetaOnly bit NULL
)

CREATE TABLE tblCustomerLicenses (
    LicenseGuid nvarchar(100) NOT NULL,
    ModuleID nvarchar(20) NOT NULL,
    QBCompanyName_machinename nvarchar(255) NULL,
    GUIDType nvarchar(10) NULL,
    Customerid int NULL,
    DateCreated datetime NULL DEFAULT GETDATE(),
    PartnerId int NULL,
    isBeingTransferred bit NULL
)

CREATE TABLE tblPartnerLicenses (
    ActivationCode uniqueidentifier NOT NULL DEFAULT NEWID() PRIMARY KEY,
    PartnerId int NULL,
    ModuleId nvarchar(20) NULL,
    GuidType nvarchar(10) NULL,
    CustomerID int NULL,
    LicenseGuid nvarchar(100) NULL,
    ActivationDate datetime NULL,
    DeactivationDate datetime NULL,
    Notes nvarchar(1000) NULL,
    AssignedToName nvarchar(255) NULL
)

CREATE TABLE tblModuleNames (
    ModuleID nvarchar(20) NOT NULL PRIMARY KEY,
    ModuleName nvarchar(100) NOT NULL,
    Category nvarchar(10) NULL,
    LicensebyFile bit NOT NULL DEFAULT 0,
    QBRequired bit NOT NULL DEFAULT 0,
    OemModule bit NOT NULL DEFAULT 0,
    ispoolable bit NOT NULL DEFAULT 0
)

CREATE TABLE tblConsultants (
    Consultantid int NOT NULL,
    PartnerId int NULL,
    LicenseGuid nvarchar(100) NOT NULL
)

CREATE TABLE tblPartnerPCdata (
    PartnerId int NOT NULL PRIMARY KEY,
    NametoShow nvarchar(255) NULL,
    logoimagename nvarchar(255) NULL,
    imageBlobFile varbinary(max) NULL,
    GLXFormHeader nvarchar(255) NULL,
    GLXFormLabel nvarchar(255) NULL,
    glxdatabase nvarchar(100) NULL,
    glxPushahabyDefault bit NULL DEFAULT 0,
    glxmnuLabelCYTEZAMapping nvarchar(255) NULL,
    glxRDFmodeltoLoadwithQBCOA nvarchar(100) NULL,
    cytezaFormHeader nvarchar(255) NULL,
    cytezaFormLabel nvarchar(255) NULL,
    cytezaRepositorydsn nvarchar(100) NULL,
    cytezaAutoLoadModel bit NULL DEFAULT 0,
    ahashowmnuNewModel bit NULL DEFAULT 0,
    ahashowmnuDefineNewSource bit NULL DEFAULT 0,
    ahashowmnuManagehierarchy bit NULL DEFAULT 0,
    ahashowmnuOpenFromFile bit NULL DEFAULT 0,
    errRepositorydsn nvarchar(100) NULL,
    MinAppVersion nvarchar(20) NULL,
    SummaryLevel nvarchar(20) NULL,
    PartnerPhone nvarchar(50) NULL,
    PartnerEmail nvarchar(255) NULL,
    ahaonly bit NULL DEFAULT 0
)

-- The partners' database servers; pword is kept encrypted by SecurityManagement.
CREATE TABLE SQLServers (
    DSNName nvarchar(100) NOT NULL,
    ServerName nvarchar(255) NULL,
    Port nvarchar(10) NULL,
    DefaultDatabase nvarchar(128) NULL,
    ServerType nvarchar(10) NULL,
    OEMType nvarchar(10) NULL,
    UserName nvarchar(128) NULL,
    pword nvarchar(500) NULL,
    PartnerId int NULL,
    ServerDestination nvarchar(10) NULL,
    istrusted bit NULL DEFAULT 0,
    ShowAsDestination bit NULL DEFAULT 1
)

CREATE TABLE tblProductVersions (
    product nvarchar(50) NOT NULL,
    pcversion nvarchar(20) NOT NULL,
    databaseversion nvarchar(20) NULL
)

CREATE TABLE tblReleaseNotes (
    Product nvarchar(50) NOT NULL,
    Version nvarchar(20) NOT NULL,
    ReleaseDate datetime NULL,
    listorder int NULL,
    note nvarchar(max) NULL,
    DontShowUser bit NULL
)

CREATE TABLE tblHelp (
    HelpItem nvarchar(100) NOT NULL,
    HelpText nvarchar(max) NULL,
    listorder int NULL
)

-- Company files seen on licensed machines (LicenseManagement.CaptureLoginAccess).
CREATE TABLE tblaccess (
    machineGUID nvarchar(100) NOT NULL,
    activefileguid nvarchar(100) NOT NULL,
    companyname nvarchar(255) NULL
)

-- The modules the program activates and licenses. LicensebyFile gives activation codes of type F
-- (per company file) instead of M; QuickBooks Desktop needs QuickBooks running.
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('0', 'CYTEZA Mapper', 'R', 0, 0, 0, 1)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('2', 'QuickBooks Desktop', 'I', 1, 1, 0, 1)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('15', 'QuickBooks Online', 'I', 1, 0, 0, 1)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('16', 'CSV Update', 'I', 1, 0, 0, 1)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('17', 'Cyteza Mapping', 'R', 1, 0, 0, 1)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('22', 'Sage 50', 'I', 1, 0, 0, 1)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('C', 'Computer Activation', NULL, 0, 0, 0, 1)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('Computer', 'Computer', NULL, 0, 0, 0, 0)
INSERT INTO tblModuleNames (ModuleID, ModuleName, Category, LicensebyFile, QBRequired, OemModule, ispoolable) VALUES ('PartnerMgt', 'Partner Management', 'P', 0, 0, 0, 0)

-- The help the program shows (frmHelp.SetHelpfield).
INSERT INTO tblHelp (HelpItem, HelpText, listorder) VALUES ('pcLicenseServer', 'The license server cannot be reached. Check that this computer is connected to the internet and that no firewall blocks the connection, then start the program again.', 1)
INSERT INTO tblHelp (HelpItem, HelpText, listorder) VALUES ('pcLicenseServer', 'If the problem continues, contact your partner.', 2)
INSERT INTO tblHelp (HelpItem, HelpText, listorder) VALUES ('pcInitializeQB', 'QuickBooks is not running or could not be opened. Start QuickBooks, open the company file you want to use and log in as the Administrator.', 1)
INSERT INTO tblHelp (HelpItem, HelpText, listorder) VALUES ('pcInitializeQB', 'When QuickBooks asks whether to allow this application to read the company file, allow it, then try again.', 2)
GO

-- Licences tab of the main window.
CREATE VIEW vw_CustomerList AS
SELECT c.CompanyName, l.Customerid, m.ModuleName, l.LicenseGuid, l.PartnerId, l.QBCompanyName_machinename
FROM tblCustomerLicenses l
LEFT JOIN tblCustomers c ON c.Customerid = l.Customerid
LEFT JOIN tblModuleNames m ON m.ModuleID = l.ModuleID
GO

-- Partners > Update UAT licenses: every customer licence of an activatable module gets an
-- activated code of its partner when it has none.
CREATE PROCEDURE usp_ResyncActivationCodes
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO tblPartnerLicenses (PartnerId, ModuleId, GuidType, CustomerID, LicenseGuid, ActivationDate, Notes)
    SELECT l.PartnerId, l.ModuleID, l.GUIDType, l.Customerid, l.LicenseGuid, ISNULL(l.DateCreated, GETDATE()), 'Resync'
    FROM tblCustomerLicenses l
    WHERE l.ModuleID NOT IN ('Computer', 'PartnerMgt')
        AND NOT EXISTS (SELECT 1 FROM tblPartnerLicenses p WHERE p.LicenseGuid = l.LicenseGuid AND p.ModuleId = l.ModuleID
                        AND p.DeactivationDate IS NULL);
END
GO
