-- Makes a new partner repository database: the GLX (general ledger) tables, the CYTEZA mapper
-- tables and the ERR error tables, with the views and stored procedures the program calls on
-- them. It is the plainest schema the program's own statements imply; GLX, CYTEZA and ERR may be
-- one database or three, so every repository database gets all of it.
-- Tables filled by SqlBulkCopy (ChartOfAccounts, TrialBalance, GeneralLedger_upload, Accounts)
-- keep their leading columns in the order of the program's DataTables, since it maps by position.

CREATE TABLE company (
    ActiveFileGUID nvarchar(100) NOT NULL PRIMARY KEY,
    CompanyName nvarchar(255) NULL,
    QBClosingDate datetime NULL,
    IsUsingAccountNumbers bit NULL,
    IsRequiringAccounts bit NULL,
    IsUsingClassTracking bit NULL,
    IsUsingAuditTrail bit NULL,
    ReportBasis nvarchar(50) NULL,
    ReportType nvarchar(50) NULL,
    QBCountry nvarchar(50) NULL,
    QBCurrency nvarchar(50) NULL,
    GUIDType nvarchar(10) NULL
)

CREATE TABLE ChartOfAccounts (
    ActiveFileGUID nvarchar(100) NOT NULL,
    AccountListID nvarchar(100) NULL,
    AccountNumber nvarchar(100) NULL,
    AccountName nvarchar(255) NULL,
    AccountType nvarchar(100) NULL,
    FullName nvarchar(255) NULL,
    Sublevel int NULL,
    Descr nvarchar(max) NULL,
    Balance decimal(18, 2) NULL,
    Balance_asofdate datetime NULL,
    LastUpdated datetime NULL,
    Active bit NULL,
    ParentRefListId nvarchar(100) NULL,
    EditSequence nvarchar(100) NULL,
    DateTimeModified datetime NULL
)

-- Staging table of the CSV upload: values stay text until usp_UpdateCOAfromUpload converts them.
CREATE TABLE ChartOfAccounts_upload (
    ActiveFileGUID nvarchar(100) NOT NULL,
    Accountpk nvarchar(100) NULL,
    Account_Number nvarchar(100) NULL,
    Account_Name nvarchar(255) NULL,
    Account_Type nvarchar(255) NULL,
    FullName nvarchar(255) NULL,
    Account_Description nvarchar(max) NULL,
    ParentAccountpk nvarchar(100) NULL,
    Balance nvarchar(100) NULL,
    Balance_asofdate nvarchar(100) NULL,
    Active nvarchar(20) NULL
)

CREATE TABLE TrialBalance (
    ActiveFileGUID nvarchar(100) NOT NULL,
    AccountListID nvarchar(100) NULL,
    AccountName nvarchar(255) NULL,
    Balance_asofDate datetime NULL,
    Balance decimal(18, 2) NULL,
    LastUpdated datetime NULL
)

CREATE TABLE TrialBalance_upload (
    ActiveFileGUID nvarchar(100) NOT NULL,
    AccountListID nvarchar(100) NULL,
    AccountName nvarchar(255) NULL,
    Balance_asofDate nvarchar(100) NULL,
    Balance nvarchar(100) NULL,
    LastUpdated nvarchar(100) NULL
)

-- Staging table of the general ledger (QuickBooks Online, QuickBooks Desktop, CSV upload); the
-- CSV check counts its columns, so it holds exactly these 14.
CREATE TABLE GeneralLedger_upload (
    ActiveFileGUID nvarchar(100) NOT NULL,
    TransactionID nvarchar(100) NULL,
    Accountpk nvarchar(100) NULL,
    TxnType nvarchar(100) NULL,
    TransactionDate nvarchar(100) NULL,
    ReferenceNumber nvarchar(255) NULL,
    Name nvarchar(255) NULL,
    Class nvarchar(255) NULL,
    Amount nvarchar(100) NULL,
    Item nvarchar(255) NULL,
    Memo nvarchar(max) NULL,
    ModifiedTime nvarchar(100) NULL,
    Lastmodifiedby nvarchar(255) NULL,
    TxnNumber nvarchar(100) NULL
)

CREATE TABLE GeneralLedger (
    ActiveFileGUID nvarchar(100) NOT NULL,
    TransactionID nvarchar(100) NULL,
    Accountpk nvarchar(100) NULL,
    TxnType nvarchar(100) NULL,
    TransactionDate datetime NULL,
    ReferenceNumber nvarchar(255) NULL,
    Name nvarchar(255) NULL,
    Class nvarchar(255) NULL,
    Amount decimal(18, 2) NULL,
    Item nvarchar(255) NULL,
    Memo nvarchar(max) NULL,
    ModifiedTime datetime NULL,
    Lastmodifiedby nvarchar(255) NULL,
    TxnNumber nvarchar(100) NULL,
    SourceData nvarchar(20) NULL
)

CREATE TABLE Balance_Sheet (
    ActiveFileGUID nvarchar(100) NOT NULL,
    AccountListID nvarchar(100) NULL,
    Balance_asofdate datetime NULL,
    Balance decimal(18, 2) NULL,
    LastUpdated datetime NULL
)

-- The mapped chart of accounts, copied from the local view v_SQLChartofAccounts.
CREATE TABLE Accounts (
    pk nvarchar(255) NULL,
    Model nvarchar(255) NULL,
    ActiveFileGUID nvarchar(100) NOT NULL,
    AccountListID nvarchar(100) NULL,
    PostingType nvarchar(50) NULL,
    AccountNumber nvarchar(100) NULL,
    AccountName nvarchar(255) NULL,
    AccountType nvarchar(100) NULL,
    FullName nvarchar(255) NULL,
    Descr nvarchar(max) NULL,
    LastUpdated datetime NULL,
    Active bit NULL,
    [AccountGrouping-A] nvarchar(255) NULL,
    [AccountGrouping-B] nvarchar(255) NULL,
    [AccountGrouping-C] nvarchar(255) NULL,
    [AccountGrouping-D] nvarchar(255) NULL,
    [AccountGroupA-sort] nvarchar(50) NULL,
    [AccountGroupB-sort] nvarchar(50) NULL,
    [AccountGroupC-sort] nvarchar(50) NULL,
    [AccountGroupD-sort] nvarchar(50) NULL,
    Parentpk nvarchar(255) NULL,
    Standardpk nvarchar(100) NULL,
    [Standard Name of category] nvarchar(255) NULL,
    modelfilter nvarchar(100) NULL,
    [Alternate mapping] nvarchar(255) NULL,
    standardRollup1 nvarchar(255) NULL,
    standardRollup2 nvarchar(255) NULL,
    standardRollup3 nvarchar(255) NULL
)

CREATE TABLE StandardCOAModels (
    ModelId nvarchar(50) NULL,
    ModelName nvarchar(255) NULL
)

CREATE TABLE miscCounts (
    PeerComparisonGUID nvarchar(100) NOT NULL,
    ValueName nvarchar(64) NOT NULL,
    [Date] datetime NOT NULL,
    [Value] float NULL
)

CREATE TABLE metricGoals (
    MeasureName nvarchar(100) NOT NULL,
    Period datetime NULL,
    Goal decimal(18, 2) NULL
)

CREATE TABLE dbversion (
    version nvarchar(20) NOT NULL
)

-- CYTEZA mapper: reporting models, mappings, pointers and source definitions.
CREATE TABLE RollupDef (
    ModelName nvarchar(100) NOT NULL,
    ModelVersion int NOT NULL,
    Standardpk nvarchar(100) NULL,
    StandardName nvarchar(255) NULL,
    Modelfilter nvarchar(100) NULL,
    DatalinkAccount nvarchar(255) NULL,
    StandardRollup1 nvarchar(255) NULL,
    StandardRollup2 nvarchar(255) NULL,
    StandardRollup3 nvarchar(255) NULL,
    Active bit NULL
)

CREATE TABLE MappingData (
    ModelName nvarchar(100) NOT NULL,
    ModelVersion int NOT NULL,
    SourceName nvarchar(255) NULL,
    Sourcepk nvarchar(100) NULL,
    Standardpk nvarchar(100) NULL,
    RowPk nvarchar(100) NULL
)

CREATE TABLE ahapointers (
    ModelName nvarchar(100) NOT NULL,
    ModelVersion int NOT NULL,
    ModelSourceType nvarchar(50) NULL,
    SourceName nvarchar(255) NULL,
    SourceType nvarchar(50) NULL,
    SQLSourceName nvarchar(100) NULL,
    Sourcepk nvarchar(100) NULL
)

CREATE TABLE tblSourceSql (
    SQLSourceName nvarchar(100) NOT NULL,
    DSNName nvarchar(100) NULL,
    SourceSQLStatement nvarchar(max) NULL,
    SourcePKSqlStatement nvarchar(max) NULL
)

-- ERR: errors and module use sent by the program.
CREATE TABLE tblErrors (
    ErrId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    MachineGuid nvarchar(100) NULL,
    ErrorLogdate datetime NULL,
    ErrorMsg nvarchar(max) NULL,
    FileName nvarchar(255) NULL,
    SentFiles varbinary(max) NULL,
    CompanyName nvarchar(255) NULL,
    MachineName nvarchar(255) NULL,
    Product nvarchar(50) NULL
)

CREATE TABLE tblModuleAccess (
    MachineGuid nvarchar(100) NULL,
    ModuleId nvarchar(50) NULL,
    CompanyName nvarchar(255) NULL,
    AccessDate datetime NULL
)

INSERT INTO dbversion (version) VALUES ('1')
GO

-- Transactions loaded per company and month (main window, tab "Data Uploaded").
CREATE VIEW vw_Loadstats AS
SELECT gl.ActiveFileGUID, c.CompanyName, YEAR(gl.TransactionDate) AS TYEAR, MONTH(gl.TransactionDate) AS TMONTH,
       COUNT(*) AS transactionsloaded, SUM(gl.Amount) AS TTotal
FROM GeneralLedger gl
LEFT JOIN company c ON c.ActiveFileGUID = gl.ActiveFileGUID
GROUP BY gl.ActiveFileGUID, c.CompanyName, YEAR(gl.TransactionDate), MONTH(gl.TransactionDate)
GO

-- Positional EXEC from QBODAL.SaveCompanyDetails: updates the company row or adds it.
CREATE PROCEDURE usp_CompanyUpsert
    @ActiveFileGUID nvarchar(100),
    @GuidType nvarchar(10),
    @CompanyName nvarchar(255),
    @QBClosingDate nvarchar(50),
    @IsUsingAccountNumbers bit,
    @IsRequiringAccounts bit,
    @IsUsingClassTracking bit,
    @ReportBasis nvarchar(50),
    @QBCountry nvarchar(50),
    @QBCurrency nvarchar(50)
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE company SET GUIDType = @GuidType, CompanyName = @CompanyName,
        QBClosingDate = CASE WHEN @QBClosingDate = '' THEN NULL ELSE @QBClosingDate END,
        IsUsingAccountNumbers = @IsUsingAccountNumbers, IsRequiringAccounts = @IsRequiringAccounts,
        IsUsingClassTracking = @IsUsingClassTracking, ReportBasis = @ReportBasis,
        QBCountry = @QBCountry, QBCurrency = @QBCurrency
    WHERE ActiveFileGUID = @ActiveFileGUID;
    INSERT INTO company (ActiveFileGUID, CompanyName, QBClosingDate, IsUsingAccountNumbers, IsRequiringAccounts,
        IsUsingClassTracking, ReportBasis, QBCountry, QBCurrency, GUIDType)
    SELECT @ActiveFileGUID, @CompanyName, CASE WHEN @QBClosingDate = '' THEN NULL ELSE @QBClosingDate END,
        @IsUsingAccountNumbers, @IsRequiringAccounts, @IsUsingClassTracking, @ReportBasis, @QBCountry, @QBCurrency, @GuidType
    WHERE NOT EXISTS (SELECT 1 FROM company WHERE ActiveFileGUID = @ActiveFileGUID);
END
GO

-- CSV upload, chart of accounts: the staged rows of the company replace its chart.
CREATE PROCEDURE usp_UpdateCOAfromUpload
    @ActiveFileGUID nvarchar(100)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM ChartOfAccounts WHERE ActiveFileGUID = @ActiveFileGUID;
    INSERT INTO ChartOfAccounts (ActiveFileGUID, AccountListID, AccountNumber, AccountName, AccountType, FullName, Sublevel,
        Descr, Balance, Balance_asofdate, LastUpdated, Active, ParentRefListId, EditSequence, DateTimeModified)
    SELECT ActiveFileGUID, Accountpk, Account_Number, Account_Name, Account_Type, FullName, 0,
        Account_Description, TRY_CONVERT(decimal(18, 2), Balance), TRY_CONVERT(datetime, Balance_asofdate), GETDATE(),
        CASE Active WHEN 'true' THEN 1 WHEN '1' THEN 1 ELSE 0 END, ParentAccountpk, '', GETDATE()
    FROM ChartOfAccounts_upload
    WHERE ActiveFileGUID = @ActiveFileGUID;
END
GO

-- CSV upload, general ledger: the staged rows dated in the range replace that range.
CREATE PROCEDURE usp_UpdateGLfromUpload
    @ActiveFileGUID nvarchar(100),
    @startdate datetime,
    @enddate datetime
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM GeneralLedger WHERE ActiveFileGUID = @ActiveFileGUID AND TransactionDate BETWEEN @startdate AND @enddate;
    INSERT INTO GeneralLedger (ActiveFileGUID, TransactionID, Accountpk, TxnType, TransactionDate, ReferenceNumber, Name, Class,
        Amount, Item, Memo, ModifiedTime, Lastmodifiedby, TxnNumber, SourceData)
    SELECT ActiveFileGUID, TransactionID, Accountpk, TxnType, TRY_CONVERT(datetime, TransactionDate), ReferenceNumber, Name, Class,
        ISNULL(TRY_CONVERT(decimal(18, 2), Amount), 0), Item, Memo, TRY_CONVERT(datetime, ModifiedTime), Lastmodifiedby, TxnNumber, 'UPL'
    FROM GeneralLedger_upload
    WHERE ActiveFileGUID = @ActiveFileGUID AND TRY_CONVERT(datetime, TransactionDate) BETWEEN @startdate AND @enddate;
END
GO

-- QuickBooks Online / Desktop: the staged rows dated in the range replace that range of the
-- general ledger, one row per transaction line (SummaryLevel None), per account and day (Day) or
-- per account and month (Month); the staged rows it used are then cleared.
CREATE PROCEDURE usp_TransformandLoadGeneralLedgerfromUpload
    @ActiveFileGUID nvarchar(100),
    @StartDate datetime,
    @EndDate datetime,
    @SOURCEdata nvarchar(20),
    @SummaryLevel nvarchar(20)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM GeneralLedger WHERE ActiveFileGUID = @ActiveFileGUID AND TransactionDate BETWEEN @StartDate AND @EndDate;
    INSERT INTO GeneralLedger (ActiveFileGUID, TransactionID, Accountpk, TxnType, TransactionDate, ReferenceNumber, Name, Class,
        Amount, Item, Memo, ModifiedTime, Lastmodifiedby, TxnNumber, SourceData)
    SELECT ActiveFileGUID, TransactionID, Accountpk, TxnType, TRY_CONVERT(datetime, TransactionDate), ReferenceNumber, Name, Class,
        ISNULL(TRY_CONVERT(decimal(18, 2), Amount), 0), Item, Memo, TRY_CONVERT(datetime, ModifiedTime), Lastmodifiedby, TxnNumber, @SOURCEdata
    FROM GeneralLedger_upload
    WHERE ActiveFileGUID = @ActiveFileGUID AND TRY_CONVERT(datetime, TransactionDate) BETWEEN @StartDate AND @EndDate
        AND ISNULL(@SummaryLevel, '') NOT IN ('Day', 'Month');
    INSERT INTO GeneralLedger (ActiveFileGUID, Accountpk, TxnType, TransactionDate, Amount, ModifiedTime, SourceData)
    SELECT ActiveFileGUID, Accountpk, 'Summary', MIN(TRY_CONVERT(datetime, TransactionDate)),
        SUM(ISNULL(TRY_CONVERT(decimal(18, 2), Amount), 0)), GETDATE(), @SOURCEdata
    FROM GeneralLedger_upload
    WHERE ActiveFileGUID = @ActiveFileGUID AND TRY_CONVERT(datetime, TransactionDate) BETWEEN @StartDate AND @EndDate
        AND @SummaryLevel = 'Day'
    GROUP BY ActiveFileGUID, Accountpk, CONVERT(date, TRY_CONVERT(datetime, TransactionDate));
    INSERT INTO GeneralLedger (ActiveFileGUID, Accountpk, TxnType, TransactionDate, Amount, ModifiedTime, SourceData)
    SELECT ActiveFileGUID, Accountpk, 'Summary', MIN(TRY_CONVERT(datetime, TransactionDate)),
        SUM(ISNULL(TRY_CONVERT(decimal(18, 2), Amount), 0)), GETDATE(), @SOURCEdata
    FROM GeneralLedger_upload
    WHERE ActiveFileGUID = @ActiveFileGUID AND TRY_CONVERT(datetime, TransactionDate) BETWEEN @StartDate AND @EndDate
        AND @SummaryLevel = 'Month'
    GROUP BY ActiveFileGUID, Accountpk, YEAR(TRY_CONVERT(datetime, TransactionDate)), MONTH(TRY_CONVERT(datetime, TransactionDate));
    DELETE FROM GeneralLedger_upload
    WHERE ActiveFileGUID = @ActiveFileGUID AND TRY_CONVERT(datetime, TransactionDate) BETWEEN @StartDate AND @EndDate;
END
GO

-- Admin > Update GL Transaction Year: moves every general ledger date by whole years so that the
-- latest transaction falls in @MaxYear.
CREATE PROCEDURE usp_UpdateTransactionYear
    @MaxYear int
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @Shift int;
    SELECT @Shift = @MaxYear - MAX(YEAR(TransactionDate)) FROM GeneralLedger;
    UPDATE GeneralLedger SET TransactionDate = DATEADD(year, @Shift, TransactionDate) WHERE @Shift IS NOT NULL;
END
GO

-- Delete Selected Company, GLX part: the caller needs the scalar 0.
CREATE PROCEDURE sp_DeleteCompanyGL
    @guid nvarchar(100)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM GeneralLedger WHERE ActiveFileGUID = @guid;
    DELETE FROM GeneralLedger_upload WHERE ActiveFileGUID = @guid;
    DELETE FROM TrialBalance WHERE ActiveFileGUID = @guid;
    DELETE FROM TrialBalance_upload WHERE ActiveFileGUID = @guid;
    DELETE FROM ChartOfAccounts WHERE ActiveFileGUID = @guid;
    DELETE FROM ChartOfAccounts_upload WHERE ActiveFileGUID = @guid;
    DELETE FROM Balance_Sheet WHERE ActiveFileGUID = @guid;
    DELETE FROM Accounts WHERE ActiveFileGUID = @guid;
    DELETE FROM miscCounts WHERE PeerComparisonGUID = @guid;
    DELETE FROM MappingData WHERE Sourcepk = @guid;
    DELETE FROM company WHERE ActiveFileGUID = @guid;
    SELECT 0;
END
GO

-- Delete Selected Company, CYTEZA part.
CREATE PROCEDURE sp_DeleteCompanyCYTEZA
    @guid nvarchar(100)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM MappingData WHERE Sourcepk = @guid;
    DELETE FROM ahapointers WHERE Sourcepk = @guid;
    DELETE FROM company WHERE ActiveFileGUID = @guid;
    SELECT 0;
END
GO

-- Delete Model Rdefs, GLX part: the mapped accounts of every version of the model. Accounts.Model
-- holds the model name, or name~version as the local mapping data writes it.
CREATE PROCEDURE sp_DeleteModelRdefGL
    @ModelName nvarchar(100)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM Accounts WHERE Model = @ModelName OR Model LIKE @ModelName + '~%';
END
GO

-- Delete Model Rdefs, CYTEZA part: the model definition, its mappings and its pointers.
CREATE PROCEDURE sp_DeleteModelRdefCYTEZA
    @ModelName nvarchar(100)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM MappingData WHERE ModelName = @ModelName;
    DELETE FROM ahapointers WHERE ModelName = @ModelName;
    DELETE FROM RollupDef WHERE ModelName = @ModelName;
END
GO

-- Delete Reporting Model, CYTEZA part: one pointer and the mappings saved under it.
CREATE PROCEDURE sp_DeleteReportingModelCYTEZA
    @FileGuid nvarchar(100),
    @ModelName nvarchar(100),
    @ModelVersion int,
    @SourceType nvarchar(50),
    @SQLSourceName nvarchar(100)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM MappingData WHERE ModelName = @ModelName AND ModelVersion = @ModelVersion AND Sourcepk = @FileGuid
        AND SourceName = @SourceType + '^' + @SQLSourceName;
    DELETE FROM ahapointers WHERE ModelName = @ModelName AND ModelVersion = @ModelVersion AND Sourcepk = @FileGuid
        AND SourceType = @SourceType AND SQLSourceName = @SQLSourceName;
END
GO

-- Delete Reporting Model, GLX part: the company's accounts mapped with that model version.
CREATE PROCEDURE sp_DeleteReportingModelGL
    @ModelName nvarchar(100),
    @ModelVersion int,
    @FileGuid nvarchar(100)
AS
BEGIN
    SET NOCOUNT ON;
    DELETE FROM Accounts WHERE ActiveFileGUID = @FileGuid
        AND (Model = @ModelName OR Model = @ModelName + '~' + CONVERT(nvarchar(10), @ModelVersion));
END
GO
