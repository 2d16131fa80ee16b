-- PC.dat, the archive database: settings, open company files and the lists kept from QuickBooks (version 1 schema, ServicePacks then add the rest)
CREATE DATABASE '@DatabaseName';

CREATE TABLE [tblSysParms] (
    [ActiveFileGUID] varchar(50), [ParmName] varchar(100), [ParmValue] varchar(1000), [ParmDesc] varchar(255));

CREATE TABLE [tblFilesInUse] (
    [ActiveFileGUID] varchar(50), [UserName] varchar(100), [StartDate] datetime, [EndDate] datetime,
    [CompanyName] varchar(255), [GeneralFund] varchar(50), [AccountName] varchar(255), [QBClosingDate] varchar(50),
    [IsUsingAccountNumbers] bit, [IsRequiringAccounts] bit, [IsUsingClassTracking] bit, [IsUsingAuditTrail] bit,
    [ReportBasis] varchar(50), [ReportType] varchar(50));

CREATE TABLE [tblAccounts] (
    [AccountListID] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [EditSequence] varchar(50),
    [Active] bit DEFAULT 1, [AccountName] varchar(255), [TimeCreated] datetime, [TimeModified] datetime,
    [FullName] varchar(255), [FullNameQB] varchar(255), [ParentRefListId] varchar(50), [ParentRefFullName] varchar(255),
    [AccountType] varchar(50), [SpecialAccountType] varchar(50), [IsTaxAccount] bit, [AccountNumber] varchar(20),
    [BankNumber] varchar(50), [Descr] varchar(4000), [Balance] decimal(19,4) DEFAULT 0,
    [TotalBalance] decimal(19,4) DEFAULT 0, [SalesTaxCodeRefListId] varchar(50), [SalesTaxCodeRefFullName] varchar(255),
    [TaxLineInfoRetListId] varchar(50), [TaxLineInfoRetTaxLineName] varchar(255), [CashFlowClassification] varchar(50),
    [CurrencyRefListId] varchar(50), [CurrencyRefFullName] varchar(255), [Balance_asofdate] datetime, [Sublevel] int,
    [StandardAccountid] varchar(20), PRIMARY KEY ([AccountListID], [ActiveFileGUID]));

CREATE TABLE [tblErrors] (
    [MachineGuid] varchar(36) NOT NULL, [ErrorLogdate] datetime NOT NULL, [ErrorMsg] varchar(max),
    CONSTRAINT [Err_Primary Key] PRIMARY KEY ([MachineGuid], [ErrorLogdate]));

CREATE TABLE [tblReportDetails] (
    [ReportName] varchar(100), [ReportDesc] varchar(255));

CREATE TABLE [tblStandardAccounts] (
    [StandardAccountId] varchar(20), [LineNbr] int);

CREATE TABLE [SQLServers] (
    [DSNName] varchar(100), [ServerName] varchar(255), [Port] varchar(10), [DefaultDatabase] varchar(255),
    [ServerType] varchar(20), [OEMType] varchar(20), [UserName] varchar(100), [pword] varchar(255), [PartnerId] int,
    [ServerDestination] varchar(20), [isTrusted] bit, [ShowAsDestination] bit);

CREATE TABLE [tblServers] (
    [DSNName] varchar(100), [ServerName] varchar(255), [Port] varchar(10), [DefaultDatabase] varchar(255),
    [UserName] varchar(100), [ServerType] varchar(20), [isTrusted] bit);

CREATE TABLE [tblModuleNames] (
    [ModuleID] varchar(20), [ModuleName] varchar(100), [QBRequired] bit, [LicenseByFile] bit, [FormName] varchar(100));

CREATE TABLE [tblEmployees] (
    [EmployeeListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [TimeCreated] datetime,
    [TimeModified] datetime, [EditSequence] varchar(50), [isActive] bit, [Salutation] varchar(255),
    [FirstName] varchar(255), [MiddleName] varchar(255), [LastName] varchar(255), [JobTitle] varchar(255),
    [Department] varchar(255), [SuperVisorId] varchar(50), [SuperVisorName] varchar(255), [EmployeeType] varchar(255),
    [AccountNumber] varchar(255), [EmployeeFullName] varchar(255), [EmployeeFullNameL] varchar(255),
    PRIMARY KEY ([EmployeeListId], [ActiveFileGUID]));

CREATE TABLE [custom_field_definition] (
    [ActiveFileGUID] varchar(50), [OwnerID] varchar(50), [DataExtId] int, [DataExtName] varchar(255),
    [DataExtType] varchar(255), [AssignedToCustomer] bit, [AssignedToVendor] bit, [AssignedToEmployee] bit,
    [DataExtListRequire] bit, [DataExtTxnRequire] bit, [DataExtFormatString] varchar(255));

CREATE TABLE [Custom_Field_Data] (
    [sourceEntry] varchar(255), [ActiveFileGUID] varchar(50), [ListId] varchar(50), [OwnerID] varchar(50),
    [DataExtName] varchar(255), [DataExtValue] varchar(255));

CREATE TABLE [tblListofDeleted] (
    [ListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [TimeCreated] datetime,
    [TimeDeleted] datetime, [ListDelType] varchar(255), [FullName] varchar(255),
    PRIMARY KEY ([ListId], [ActiveFileGUID]));

CREATE TABLE [tblCustomers] (
    [CustomerListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [EditSequence] varchar(50),
    [IsActive] bit, [CustomerName] varchar(255), [CustomerFullName] varchar(255), [TimeCreated] datetime,
    [TimeModified] datetime, [ClassListId] varchar(50), [ClassName] varchar(255), [ParentListId] varchar(50),
    [ParentName] varchar(255), [Sublevel] int, [CompanyName] varchar(255), [Salutation] varchar(255),
    [FirstName] varchar(255), [MiddleName] varchar(255), [LastName] varchar(255), [JobTitle] varchar(255),
    [BillAddr1] varchar(255), [BillAddr2] varchar(255), [BillAddr3] varchar(255), [BillAddr4] varchar(255),
    [BillAddr5] varchar(255), [BillCity] varchar(255), [BillState] varchar(255), [BillPostalCode] varchar(255),
    [BillCountry] varchar(255), [BillNote] varchar(255), [BillAddrBlock1] varchar(255), [BillAddrBlock2] varchar(255),
    [BillAddrBlock3] varchar(255), [BillAddrBlock4] varchar(255), [BillAddrBlock5] varchar(255),
    [ShipAddr1] varchar(255), [ShipAddr2] varchar(255), [ShipAddr3] varchar(255), [ShipAddr4] varchar(255),
    [ShipAddr5] varchar(255), [ShipCity] varchar(255), [ShipState] varchar(255), [ShipPostalCode] varchar(255),
    [ShipCountry] varchar(255), [ShipNote] varchar(255), [ShipAddrBlock1] varchar(255), [ShipAddrBlock2] varchar(255),
    [ShipAddrBlock3] varchar(255), [ShipAddrBlock4] varchar(255), [ShipAddrBlock5] varchar(255), [Phone] varchar(255),
    [AltPhone] varchar(255), [Fax] varchar(255), [Contact] varchar(255), [AltContact] varchar(255),
    [Email] varchar(255), [CustomerTypeListId] varchar(50), [CustomerTypeName] varchar(255),
    [TermsListId] varchar(50), [TermsName] varchar(255), [SalesRepListId] varchar(50), [SalesRepName] varchar(255),
    [Balance] decimal(19,4), [TotalBalance] decimal(19,4), [SalesTaxCodeListId] varchar(50),
    [SalesTaxCodeName] varchar(255), [ItemSalesTaxListId] varchar(50), [ItemSalesTaxName] varchar(255),
    [ResaleNumber] varchar(255), [AccountNumber] varchar(255), [CreditLimit] decimal(19,4),
    [PrefPaymentListId] varchar(50), [PrefPaymentName] varchar(255), [CreditCardNumber] varchar(255),
    [ExpirationMonth] int, [ExpirationYear] int, [NameOnCard] varchar(255), [CreditCardAddress] varchar(255),
    [CreditCardPostalCode] varchar(255), [JobStatus] varchar(255), [JobStartDate] datetime,
    [JobProjectedEndDate] datetime, [JobEndDate] datetime, [JobDesc] varchar(4000), [JobTypeListId] varchar(50),
    [JobTypeName] varchar(255), [Notes] varchar(4000), PRIMARY KEY ([CustomerListId], [ActiveFileGUID]));

CREATE TABLE [tblCustomerShipto] (
    [CustomerListId] varchar(50), [ActiveFileGUID] varchar(50), [CustomerFullName] varchar(255),
    [ShiptoName] varchar(255), [DefaultShipto] bit, [ShipAddr1] varchar(255), [ShipAddr2] varchar(255),
    [ShipAddr3] varchar(255), [ShipAddr4] varchar(255), [ShipAddr5] varchar(255), [ShipCity] varchar(255),
    [ShipState] varchar(255), [ShipPostalCode] varchar(255), [ShipCountry] varchar(255), [ShipNote] varchar(255));

CREATE TABLE [tblVendors] (
    [VendorListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [EditSequence] varchar(50),
    [VendorName] varchar(255), [IsActive] bit, [TimeCreated] datetime, [TimeModified] datetime,
    [ClassListId] varchar(50), [ClassName] varchar(255), [CompanyName] varchar(255), [Salutation] varchar(255),
    [FirstName] varchar(255), [MiddleName] varchar(255), [LastName] varchar(255), [JobTitle] varchar(255),
    [VendorAddr1] varchar(255), [VendorAddr2] varchar(255), [VendorAddr3] varchar(255), [VendorAddr4] varchar(255),
    [VendorAddr5] varchar(255), [VendorCity] varchar(255), [VendorState] varchar(255),
    [VendorPostalCode] varchar(255), [VendorCountry] varchar(255), [ShipAddr1] varchar(255), [ShipAddr2] varchar(255),
    [ShipAddr3] varchar(255), [ShipAddr4] varchar(255), [ShipAddr5] varchar(255), [ShipCity] varchar(255),
    [ShipState] varchar(255), [ShipPostalCode] varchar(255), [ShipCountry] varchar(255), [ShipNote] varchar(255),
    [Phone] varchar(255), [AltPhone] varchar(255), [Fax] varchar(255), [CC] varchar(255), [Contact] varchar(255),
    [AltContact] varchar(255), [VendorTypeListId] varchar(50), [VendorListName] varchar(255),
    [TermsListId] varchar(50), [TermsName] varchar(255), [CreditLimit] decimal(19,4), [VendorTaxIdent] varchar(255),
    [IsVendorEligibleFor1099] bit, [BillingRateListId] varchar(50), [BillingRateName] varchar(255),
    [CurrencyListId] varchar(50), [CurrencyName] varchar(255), [AccountNumber] varchar(255), [Balance] decimal(19,4),
    [SalesTaxCodeRefListId] varchar(50), [SalesTaxCodeRefFullName] varchar(255), [SalesTaxCountry] varchar(255),
    [IsSalesTaxAgency] bit, [SalesTaxReturnRefListId] varchar(50), [SalesTaxReturnRefFullName] varchar(255),
    [TaxRegistrationNumber] varchar(255), [ReportingPeriod] varchar(255), [IsTaxTrackedOnPurchases] bit,
    [TaxOnPurchasesAccountRefListId] varchar(50), [TaxOnPurchasesAccountRefFullName] varchar(255),
    [IsTaxTrackedOnSales] bit, [TaxOnSalesAccountRefListId] varchar(50), [TaxOnSalesAccountRefFullName] varchar(255),
    [IsTaxOnTax] bit, PRIMARY KEY ([VendorListId], [ActiveFileGUID]));

CREATE TABLE [tblVendorContacts] (
    [VendorListId] varchar(50), [ActiveFileGUID] varchar(50), [LineNbr] int, [VendorContactListId] varchar(50),
    [TimeCreated] datetime, [TimeModified] datetime, [EditSequence] varchar(50), [Contact] varchar(255),
    [Salutation] varchar(255), [FirstName] varchar(255), [MiddleName] varchar(255), [LastName] varchar(255),
    [JobTitle] varchar(255));

CREATE TABLE [tblItems] (
    [ItemListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [EditSequence] varchar(50),
    [ItemName] varchar(255), [IsActive] bit, [ItemType] varchar(255), [ItemFullName] varchar(255),
    [TimeCreated] datetime, [TimeModified] datetime, [BarCodeValue] varchar(255), [ClassListId] varchar(50),
    [ClassName] varchar(255), [ParentListId] varchar(50), [ParentName] varchar(255), [Sublevel] int,
    [UOMSetListId] varchar(50), [UOMName] varchar(255), [SalesTaxCodeListId] varchar(50),
    [SalesTaxCodeName] varchar(255), [Desc] varchar(4000), [Price] decimal(19,4), [PricePercent] decimal(19,4),
    [AccountListId] varchar(50), [AccountName] varchar(255), [SalesDesc] varchar(4000), [SalesPrice] decimal(19,4),
    [IncomeAccountListId] varchar(50), [IncomeAccountName] varchar(255), [PurchaseDesc] varchar(4000),
    [PurchaseCost] decimal(19,4), [ExpenseAccountListId] varchar(50), [ExpenseAccountName] varchar(255),
    [PrefVendorListId] varchar(50), [PrefVendorName] varchar(255), [ManufacturerPartNumber] varchar(255),
    [ExternalGUID] varchar(50), [COGSAccountListId] varchar(50), [COGSAccountName] varchar(255),
    [AssetAccountListId] varchar(50), [AssetAccountName] varchar(255), [ReorderPoint] decimal(19,4),
    [Max] decimal(19,4), [QuantityOnHand] decimal(19,4), [AverageCost] decimal(19,4), [QuantityOnOrder] decimal(19,4),
    [QuantityOnSalesOrder] decimal(19,4), [TaxRate] decimal(19,4), [TaxVendorListId] varchar(50),
    [TaxVendorName] varchar(255), [SpecialItemType] varchar(255), PRIMARY KEY ([ItemListId], [ActiveFileGUID]));

CREATE TABLE [tblItemInventory] (
    [ItemListId] varchar(50), [ActiveFileGUID] varchar(50), [EditSequence] varchar(50), [TimeCreated] datetime,
    [TimeModified] datetime, [ItemInventoryAssemblyRefListId] varchar(50),
    [ItemInventoryAssemblyRefFullName] varchar(255), [ItemInventoryRefListid] varchar(50),
    [ItemInventoryRefFullName] varchar(255), [InventorySiteListId] varchar(50), [InventorySiteFullName] varchar(255),
    [InventorySiteLocationFullName] varchar(255), [ReorderLevel] decimal(19,4), [QuantityOnHand] decimal(19,4),
    [QuantityOnPurchaseOrders] decimal(19,4), [QuantityOnSalesOrders] decimal(19,4),
    [QuantityToBeBuiltByPendingBuildTxns] decimal(19,4), [QuantityRequiredByPendingBuildTxns] decimal(19,4),
    [QuantityOnPendingTransfers] decimal(19,4), [AssemblyBuildPoint] decimal(19,4),
    [InventorySiteLocationsListId] varchar(50));

CREATE TABLE [tblInventorySite] (
    [InventorySiteListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [EditSequence] varchar(50),
    [IsActive] bit, [Name] varchar(255), [TimeCreated] datetime, [TimeModified] datetime,
    [ParentSiteRefListId] varchar(50), [ParentSiteRefFullName] varchar(255), [IsDefaultSite] bit,
    [SiteDesc] varchar(4000), [Contact] varchar(255), [Phone] varchar(255), [Fax] varchar(255), [Email] varchar(255),
    [SiteAddr1] varchar(255), [SiteAddr2] varchar(255), [SiteAddr3] varchar(255), [SiteAddr4] varchar(255),
    [SiteAddr5] varchar(255), [SiteCity] varchar(255), [SiteState] varchar(255), [SitePostalCode] varchar(255),
    [SiteCountry] varchar(255), [SiteBlockAddr1] varchar(255), [SiteBlockAddr2] varchar(255),
    [SiteBlockAddr3] varchar(255), [SiteBlockAddr4] varchar(255), [SiteBlockAddr5] varchar(255),
    PRIMARY KEY ([InventorySiteListId], [ActiveFileGUID]));

CREATE TABLE [tblItemInventoryAssembly] (
    [ItemInventoryAssemblyListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL,
    [EditSequence] varchar(50), [IsActive] bit, [Name] varchar(255), [FullName] varchar(255), [TimeCreated] datetime,
    [TimeModified] datetime, [BarCodeValue] varchar(255), [ClassRefListId] varchar(50),
    [ClassRefFullName] varchar(255), [ParentRefListId] varchar(50), [ParentRefFullName] varchar(255), [Sublevel] int,
    [ManufacturerPartNumber] varchar(255), [UOMListId] varchar(50), [UOMFullName] varchar(255), [IsTaxIncluded] bit,
    [SalesTaxCodeRefListId] varchar(50), [SalesTaxCodeRefFullName] varchar(255), [SalesDesc] varchar(4000),
    [SalesPrice] decimal(19,4), [IncomeAccountRefListId] varchar(50), [IncomeAccountRefFullName] varchar(255),
    [PurchaseDesc] varchar(4000), [PurchaseCost] decimal(19,4), [PurchaseTaxCodeRefListId] varchar(50),
    [PurchaseTaxCodeRefFullName] varchar(255), [COGAccountRefListId] varchar(50),
    [COGAccountRefFullName] varchar(255), [PrefVendorRefListId] varchar(50), [PrefVendorRefFullName] varchar(255),
    [AssetAccountRefListId] varchar(50), [AssetAccountRefFullName] varchar(255), [BuildPoint] decimal(19,4),
    [Max] decimal(19,4), [QuantityOnHand] decimal(19,4), [AverageCost] decimal(19,4), [QuantityOnOrder] decimal(19,4),
    [QuantityOnSalesOrder] decimal(19,4), [ExternalGUID] varchar(50), [Quantity] decimal(19,4),
    PRIMARY KEY ([ItemInventoryAssemblyListId], [ActiveFileGUID]));

CREATE TABLE [tblItemInventoryAssemblyLine] (
    [ItemInventoryAssemblyListId] varchar(50), [ActiveFileGUID] varchar(50), [LineNbr] int,
    [ItemInventoryAssemblyLineListId] varchar(50), [FullName] varchar(255), [Quantity] decimal(19,4));

CREATE TABLE [tblItemGroups] (
    [ItemGroupListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [EditSequence] varchar(50),
    [IsActive] bit, [Name] varchar(255), [TimeCreated] datetime, [TimeModified] datetime, [BarCodeValue] varchar(255),
    [ItemDesc] varchar(4000), [UOMListId] varchar(50), [UOMFullName] varchar(255), [IsPrintItemsInGroup] bit,
    [SpecialItemType] varchar(255), [ExternalGUID] varchar(50), PRIMARY KEY ([ItemGroupListId], [ActiveFileGUID]));

CREATE TABLE [tblItemGroupLine] (
    [ItemGroupListId] varchar(50), [ActiveFileGUID] varchar(50), [ItemGroupLineListId] varchar(50),
    [FullName] varchar(255), [Quantity] decimal(19,4), [UOM] varchar(255));

CREATE TABLE [tblSalesReps] (
    [SalesrepListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [isActive] bit,
    [TimeCreated] datetime, [TimeModified] datetime, [EditSequence] varchar(50), [Initial] varchar(255),
    [SalesRepEntityId] varchar(50), [SalesRepEntityName] varchar(255),
    PRIMARY KEY ([SalesrepListId], [ActiveFileGUID]));

CREATE TABLE [tblPayrollItemsNonWage] (
    [ListId] varchar(50) NOT NULL, [ActiveFileGUID] varchar(50) NOT NULL, [TimeCreated] datetime,
    [TimeModified] datetime, [EditSequence] varchar(50), [IsActive] bit, [Name] varchar(255),
    [NonWageType] varchar(255), [ExpenseAccountRefListId] varchar(50), [ExpenseAccountRefFullName] varchar(255),
    [LiabilityAccountRefListId] varchar(50), [LiabilityAccountRefFullName] varchar(255),
    PRIMARY KEY ([ListId], [ActiveFileGUID]))
