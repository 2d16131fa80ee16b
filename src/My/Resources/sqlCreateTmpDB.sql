-- pctmpData.dat, the work database: copies of PC.dat lists, QuickBooks extracts, the CYTEZA mapper tables and the views read by the program
CREATE DATABASE '@DatabaseName';

CREATE TABLE [tblAccounts] (
    [AccountListID] varchar(50), [ActiveFileGUID] varchar(50), [EditSequence] varchar(50), [Active] bit DEFAULT 1,
    [AccountName] varchar(255), [TimeCreated] datetime, [TimeModified] datetime, [FullName] varchar(255),
    [FullNameQB] varchar(255), [ParentRefListId] varchar(50), [ParentRefFullName] varchar(255), [AccountType] varchar(50),
    [SpecialAccountType] varchar(50), [IsTaxAccount] bit, [AccountNumber] varchar(20), [BankNumber] varchar(50),
    [Descr] varchar(4000), [Balance] decimal(19,4) DEFAULT 0, [TotalBalance] decimal(19,4) DEFAULT 0,
    [SalesTaxCodeRefListId] varchar(50), [SalesTaxCodeRefFullName] varchar(255), [TaxLineInfoRetListId] varchar(50),
    [TaxLineInfoRetTaxLineName] varchar(255), [CashFlowClassification] varchar(50), [CurrencyRefListId] varchar(50),
    [CurrencyRefFullName] varchar(255), [Balance_asofdate] datetime, [Sublevel] int);

CREATE TABLE [tblFilesInUse] (
    [ActiveFileGUID] varchar(50), [UserName] varchar(100), [StartDate] datetime, [EndDate] datetime,
    [CompanyName] varchar(255), [GeneralFund] varchar(50), [AccountName] varchar(255), [QBClosingDate] varchar(50),
    [IsUsingAccountNumbers] bit, [IsRequiringAccounts] bit, [IsUsingClassTracking] bit, [IsUsingAuditTrail] bit,
    [ReportBasis] varchar(50), [ReportType] varchar(50), [QBCountry] varchar(50), [QBCurrency] varchar(50));

CREATE TABLE [tblStandardAccounts] (
    [StandardAccountId] varchar(20), [LineNbr] int);

CREATE TABLE [tblVendors] (
    [VendorListId] varchar(50), [VendorName] varchar(255));

CREATE TABLE [tblTrialBalance] (
    [AccountName] varchar(255), [ParentName] varchar(255), [Balance] decimal(19,4), [AccountListId] varchar(50));

CREATE TABLE [tblCurrentGLData] (
    [ModifiedTime] datetime, [NameAccountNumber] varchar(50), [LastModifiedBy] varchar(100), [TxnDate] datetime,
    [Account] varchar(255), [Memo] varchar(4000), [TxnNumber] varchar(50), [Name] varchar(255), [Class] varchar(255),
    [ClearedStatus] varchar(50), [SplitAccount] varchar(255), [Amount] decimal(19,4), [TxnType] varchar(100),
    [Item] varchar(255), [RefNumber] varchar(50), [TxnID] varchar(50), [AccountListId] varchar(50));

CREATE TABLE [tblCurrentPayrollData] (
    [PayDate] datetime, [EmployeeName] varchar(255), [PayrollItem] varchar(255), [Amount] decimal(19,4),
    [AccountNumber] varchar(50), [TransactionType] varchar(100));

CREATE TABLE [tblSessionData] (
    [ParmName] varchar(100), [ParmValue] varchar(255));

CREATE TABLE [SQLAccountTypes] (
    [accounttype] varchar(50), [postingtype] varchar(10));

CREATE TABLE [SAGEAccountTypes] (
    [AccountTypeid] int, [SQLAccountType] varchar(50));

CREATE TABLE [tblSourceSql] (
    [SqlSourceName] varchar(100), [DSNName] varchar(100), [SourceSqlStatement] varchar(max), [SourcePKSql] varchar(max),
    [SourceType] varchar(50));

CREATE TABLE [CYTEZADataSource] (
    [SQLSourceName] varchar(100), [DSNName] varchar(100), [SourceSql] varchar(max), [SourcePkSql] varchar(max),
    [SourceType] varchar(50), [Sourcepk] varchar(50), [SourceName] varchar(255));

CREATE TABLE [CYTEZADataSource_Save] (
    [SQLSourceName] varchar(100), [DSNName] varchar(100), [SourceSql] varchar(max), [SourcePkSql] varchar(max),
    [SourceType] varchar(50), [Sourcepk] varchar(50), [SourceName] varchar(255));

CREATE TABLE [CYTEZAModelData] (
    [ModelName] varchar(100), [ModelVersion] int, [SourceFile] varchar(255), [SourceType] varchar(50));

CREATE TABLE [CYTEZAModelData_Save] (
    [ModelName] varchar(100), [ModelVersion] int, [SourceFile] varchar(255), [SourceType] varchar(50));

CREATE TABLE [CYTEZARollupDef] (
    [ModelName] varchar(100), [ModelVersion] int DEFAULT 1, [StandardPk] varchar(50), [StandardName] varchar(255),
    [ModelFilter] varchar(50), [AlternateMapping] varchar(255), [Standard-Rollup-1] varchar(255),
    [Standard-Rollup-2] varchar(255), [Standard-Rollup-3] varchar(255), [ActiveFlag] bit DEFAULT 1, [ranking] int);

CREATE TABLE [CYTEZARollupDef_Save] (
    [ModelName] varchar(100), [ModelVersion] int DEFAULT 1, [StandardPk] varchar(50), [StandardName] varchar(255),
    [ModelFilter] varchar(50), [AlternateMapping] varchar(255), [Standard-Rollup-1] varchar(255),
    [Standard-Rollup-2] varchar(255), [Standard-Rollup-3] varchar(255), [ActiveFlag] bit DEFAULT 1, [ranking] int);

CREATE TABLE [CYTEZAMappingData] (
    [SourcePk] varchar(50), [RowPk] varchar(50), [StandardPk] varchar(50), [ModelName] varchar(100),
    [ModelVersion] int, [SourceName] varchar(255));

CREATE TABLE [CYTEZAMappingData_Save] (
    [SourcePk] varchar(50), [RowPk] varchar(50), [StandardPk] varchar(50), [ModelName] varchar(100),
    [ModelVersion] int, [SourceName] varchar(255));

CREATE TABLE [CYTEZAMappingSource] (
    [SourcePk] varchar(50), [RowPk] varchar(50), [RowPkParent] varchar(50), [Description] varchar(255),
    [ModelFilter] varchar(50), [AccountType] varchar(50), [AccountBalance] decimal(19,4), [ActiveFlag] bit DEFAULT 1);

CREATE TABLE [CYTEZAMappingSource_Save] (
    [SourcePk] varchar(50), [RowPk] varchar(50), [RowPkParent] varchar(50), [Description] varchar(255),
    [ModelFilter] varchar(50), [AccountType] varchar(50), [AccountBalance] decimal(19,4), [ActiveFlag] bit DEFAULT 1);

CREATE TABLE [CYTEZAReportingHierarchy] (
    [NodeId] varchar(255), [ParentNode] varchar(255));

CREATE TABLE [CYTEZAReportingNodeDetails] (
    [NodeId] varchar(255), [NodeType] varchar(50), [NodeDescription] varchar(255), [NodeLevel] int, [NodeSortOrder] int);

CREATE TABLE [StandardCOAModels] (
    [ModelId] int, [ModelName] varchar(100));

CREATE TABLE [StandardCOA] (
    [ModelId] int, [StandardAccountNum] int, [accountnum-and-name] varchar(255), [StandardAccountName] varchar(255),
    [Statement] varchar(50), [AccountGroupA] varchar(255), [AccountGroupB] varchar(255), [AccountGroupC] varchar(255),
    [AccountGroupD] varchar(255));

CREATE TABLE [StandardCOAMapping] (
    [ActiveFileGUID] varchar(50), [ModelId] int, [AccountListid] varchar(50), [StandardAccountNum] varchar(20));

CREATE TABLE [SQLRollupDef] (
    [ModelName] varchar(100), [ModelVersion] int, [Standardpk] varchar(50), [StandardName] varchar(255),
    [Modelfilter] varchar(50), [DatalinkAccount] varchar(255), [StandardRollup1] varchar(255),
    [StandardRollup2] varchar(255), [StandardRollup3] varchar(255), [Active] bit);

CREATE TABLE [SQLmappingdata] (
    [ModelName] varchar(100), [ModelVersion] int, [SourceName] varchar(255), [Sourcepk] varchar(50),
    [Standardpk] varchar(50), [Rowpk] varchar(50), [SourceRowPK] varchar(101), [ModelNameVersion] varchar(105));

CREATE TABLE [SQLChartofAccounts] (
    [pk] varchar(101), [ActiveFileGUID] varchar(50), [AccountListID] varchar(50), [AccountNumber] varchar(20),
    [AccountName] varchar(255), [AccountType] varchar(50), [FullName] varchar(255), [SubLevel] varchar(10),
    [Descr] varchar(4000), [Balance] decimal(19,4), [Balance_asofdate] varchar(50), [LastUpdated] datetime, [Active] bit,
    [ParentRefListId] varchar(50), [EditSequence] varchar(50), [DateTimeModified] varchar(50));

CREATE TABLE [tbl_validations] (
    [ValidationName] varchar(100), [tblLookup] varchar(50));

CREATE TABLE [TBL_VALUES] (
    [ValidationName] varchar(100), [ValueQB] varchar(255), [ValueDCL] varchar(255), [ValueDesc] varchar(255));

CREATE TABLE [TBL_VALUEPAIRS] (
    [ValidationName] varchar(100), [Value1] varchar(255), [Value2] varchar(255), [ValueDesc] varchar(255));

CREATE TABLE [tblEmployees] (
    [EmployeeListID] varchar(50), [ActiveFileGuid] varchar(50), [EditSequence] varchar(50), [TimeCreated] datetime,
    [TimeModified] datetime, [isActive] bit, [Salutation] varchar(255), [FirstName] varchar(255),
    [MiddleName] varchar(255), [LastName] varchar(255), [JobTitle] varchar(255), [Department] varchar(255),
    [SupervisorID] varchar(50), [SupervisorName] varchar(255), [EmployeeType] varchar(255),
    [AccountNumber] varchar(255), [EmployeeFullName] varchar(255), [EmployeeFullNameL] varchar(255));

CREATE TABLE [tblSalesreps] (
    [SalesrepListID] varchar(50), [ActiveFileGuid] varchar(50), [EditSequence] varchar(50), [TimeCreated] datetime,
    [TimeModified] datetime, [isActive] bit, [Initial] varchar(255), [SalesRepEntityID] varchar(50),
    [SalesRepEntityName] varchar(255));

CREATE TABLE [tblListOfDeleted] (
    [ListID] varchar(50), [ActiveFileGuid] varchar(50), [TimeCreated] datetime, [TimeDeleted] datetime,
    [ListDelType] varchar(255), [FullName] varchar(255));

CREATE TABLE [Custom_Field_Definition] (
    [ActiveFileGuid] varchar(50), [OwnerID] varchar(50), [DataExtID] int, [DataExtName] varchar(255),
    [DataExtType] varchar(255), [AssignedToCustomer] bit, [AssignedToVendor] bit, [AssignedToEmployee] bit,
    [DataExtListRequire] bit, [DataExtTxnRequire] bit, [DataExtFormatString] varchar(255));

CREATE TABLE [Custom_Field_Data] (
    [ActiveFileGuid] varchar(50), [SourceEntry] varchar(255), [ListId] varchar(50), [OwnerID] varchar(50),
    [DataExtName] varchar(255), [DataExtValue] varchar(255));

CREATE TABLE [tblPayrollItemsNonWage] (
    [ListId] varchar(50), [TimeCreated] datetime, [TimeModified] datetime, [EditSequence] varchar(50),
    [Name] varchar(255), [IsActive] bit, [NonWageType] varchar(255), [ExpenseAccountRefListId] varchar(50),
    [ExpenseAccountRefFullName] varchar(255), [LiabilityAccountRefListId] varchar(50),
    [LiabilityAccountRefFullName] varchar(255));

CREATE TABLE [tblItemInventory] (
    [ItemListId] varchar(50), [ActiveFileGUID] varchar(50), [EditSequence] varchar(50), [TimeCreated] datetime,
    [TimeModified] datetime, [ItemInventoryAssemblyRefListId] varchar(50),
    [ItemInventoryAssemblyRefFullName] varchar(255), [ItemInventoryRefListid] varchar(50),
    [ItemInventoryRefFullName] varchar(255), [InventorySiteListId] varchar(50), [InventorySiteFullName] varchar(255),
    [InventorySiteLocationsListId] varchar(50), [InventorySiteLocationFullName] varchar(255),
    [ReorderLevel] decimal(19,4), [QuantityOnHand] decimal(19,4), [QuantityOnPurchaseOrders] decimal(19,4),
    [QuantityOnSalesOrders] decimal(19,4), [QuantityToBeBuiltByPendingBuildTxns] decimal(19,4),
    [QuantityRequiredByPendingBuildTxns] decimal(19,4), [QuantityOnPendingTransfers] decimal(19,4),
    [AssemblyBuildPoint] decimal(19,4));

CREATE TABLE [tblInventorySite] (
    [InventorySiteListId] varchar(50), [ActiveFileGuid] varchar(50), [EditSequence] varchar(50),
    [TimeCreated] datetime, [TimeModified] datetime, [isActive] bit, [Name] varchar(255),
    [ParentSiteRefListId] varchar(50), [ParentSiteRefFullName] varchar(255), [IsDefaultSite] bit,
    [SiteDesc] varchar(4000), [Contact] varchar(255), [Phone] varchar(255), [Fax] varchar(255), [Email] varchar(255),
    [SiteAddr1] varchar(255), [SiteAddr2] varchar(255), [SiteAddr3] varchar(255), [SiteAddr4] varchar(255),
    [SiteAddr5] varchar(255), [SiteCity] varchar(255), [SiteState] varchar(255), [SitePostalCode] varchar(255),
    [SiteCountry] varchar(255), [SiteBlockAddr1] varchar(255), [SiteBlockAddr2] varchar(255),
    [SiteBlockAddr3] varchar(255), [SiteBlockAddr4] varchar(255), [SiteBlockAddr5] varchar(255));

CREATE TABLE [tblItemInventoryAssembly] (
    [ItemInventoryAssemblyListId] varchar(50), [ActiveFileGuid] varchar(50), [EditSequence] varchar(50),
    [TimeCreated] datetime, [TimeModified] datetime, [isActive] bit, [Name] varchar(255), [FullName] varchar(255),
    [BarCodeValue] varchar(255), [ClassRefListId] varchar(50), [ClassRefFullName] varchar(255),
    [ParentRefListId] varchar(50), [ParentRefFullName] varchar(255), [SubLevel] int,
    [ManufacturerPartNumber] varchar(255), [UOMListId] varchar(50), [UOMFullName] varchar(255), [IsTaxIncluded] bit,
    [SalesTaxCodeRefListId] varchar(50), [SalesTaxCodeRefFullName] varchar(255), [SalesDesc] varchar(4000),
    [SalesPrice] decimal(19,4), [IncomeAccountRefListId] varchar(50), [IncomeAccountRefFullName] varchar(255),
    [PurchaseDesc] varchar(4000), [PurchaseCost] decimal(19,4), [PurchaseTaxCodeRefListId] varchar(50),
    [PurchaseTaxCodeRefFullName] varchar(255), [COGAccountRefListId] varchar(50),
    [COGAccountRefFullName] varchar(255), [PrefVendorRefListId] varchar(50), [PrefVendorRefFullName] varchar(255),
    [AssetAccountRefListId] varchar(50), [AssetAccountRefFullName] varchar(255), [BuildPoint] decimal(19,4),
    [Max] decimal(19,4), [QuantityOnHand] decimal(19,4), [AverageCost] decimal(19,4), [QuantityOnOrder] decimal(19,4),
    [QuantityOnSalesOrder] decimal(19,4), [ExternalGUID] varchar(50));

CREATE TABLE [tblItemInventoryAssemblyLine] (
    [ItemInventoryAssemblyListId] varchar(50), [ActiveFileGuid] varchar(50),
    [ItemInventoryAssemblyLineListId] varchar(50), [LineNbr] int, [FullName] varchar(255), [Quantity] decimal(19,4));

CREATE TABLE [tblItemGroups] (
    [ItemGroupListId] varchar(50), [ActiveFileGuid] varchar(50), [EditSequence] varchar(50), [TimeCreated] datetime,
    [TimeModified] datetime, [isActive] bit, [Name] varchar(255), [BarCodeValue] varchar(255),
    [ItemDesc] varchar(4000), [UOMListId] varchar(50), [UOMFullName] varchar(255), [IsPrintItemsInGroup] bit,
    [SpecialItemType] varchar(255), [ExternalGUID] varchar(50));

CREATE TABLE [tblItemGroupLine] (
    [ItemGroupListId] varchar(50), [ActiveFileGuid] varchar(50), [ItemGroupLineListId] varchar(50),
    [FullName] varchar(255), [Quantity] decimal(19,4), [UOM] varchar(255));

CREATE TABLE [tblTransactions] (
    [TxnId] varchar(50), [ActiveFileGUID] varchar(50), [TimeCreated] datetime, [TimeModified] datetime,
    [TxnType] varchar(255), [TxnLineID] varchar(50), [EntityRefId] varchar(50), [EntityRefName] varchar(255),
    [AccountRefId] varchar(50), [AccountRefName] varchar(255), [TxnDate] datetime, [RefNumber] varchar(50),
    [Amount] decimal(19,4), [CurrencyRefId] varchar(50), [CurrencyRefName] varchar(255), [ExchangeRate] decimal(19,4),
    [AmountInHomeCurrency] decimal(19,4), [Memo] varchar(4000));

CREATE TABLE [tblInvoices] (
    [txnID] varchar(50), [InvCM] varchar(255), [RefNumber] varchar(50), [EditSequence] varchar(50),
    [TimeCreated] datetime, [TimeModified] datetime, [CustomerRefID] varchar(50), [CustomerRefName] varchar(255),
    [ARAccountListID] varchar(50), [ClassRefId] varchar(50), [ClassRefName] varchar(255), [SalesRepRefID] varchar(50),
    [SalesRepName] varchar(255), [ShipDate] datetime, [TxnNumber] varchar(255), [TxnDate] datetime,
    [PONumber] varchar(255), [BillAddr1] varchar(255), [BillAddr2] varchar(255), [BillAddr3] varchar(255),
    [BillAddr4] varchar(255), [BillAddr5] varchar(255), [BillCity] varchar(255), [BillState] varchar(255),
    [BillPostalCode] varchar(255), [BillCountry] varchar(255), [ShipAddr1] varchar(255), [ShipAddr2] varchar(255),
    [ShipCity] varchar(255), [ShipState] varchar(255), [ShipPostalCode] varchar(255), [ShipCountry] varchar(255),
    [TermsRefId] varchar(50), [TermsRefName] varchar(255), [SalesRepRefName] varchar(255),
    [ShipMethodRefId] varchar(50), [ShipMethodRefName] varchar(255), [FOB] varchar(255), [SubTotal] decimal(19,4),
    [SalesTaxPercentage] decimal(19,4), [SalesTaxTotal] decimal(19,4), [AppliedAmount] decimal(19,4),
    [BalanceRemaining] decimal(19,4), [CurrencyRefID] varchar(50), [CurrencyRefName] varchar(255), [isPaid] bit,
    [IsToBePrinted] bit, [IsToBeEmailed] bit);

CREATE TABLE [tblInvoiceDetails] (
    [txnId] varchar(50), [RefNumber] varchar(50), [LineNbr] int, [TxnLineId] varchar(50), [ItemRefID] varchar(50),
    [ItemRefName] varchar(255), [Desc] varchar(4000), [Quantity] decimal(19,4), [UnitOfMeasure] varchar(255),
    [Rate] decimal(19,4), [ClassRefId] varchar(50), [ClassRefName] varchar(255), [Amount] decimal(19,4),
    [SalesTaxRefId] varchar(50), [SalesTaxRefName] varchar(255));

CREATE TABLE [tblCreditMemos] (
    [txnID] varchar(50), [InvCM] varchar(255), [RefNumber] varchar(50), [EditSequence] varchar(50),
    [TimeCreated] datetime, [TimeModified] datetime, [CustomerRefID] varchar(50), [CustomerRefName] varchar(255),
    [ClassRefId] varchar(50), [ClassRefName] varchar(255), [SalesRepRefID] varchar(50), [SalesRepName] varchar(255),
    [ShipDate] datetime, [TxnNumber] varchar(255), [TxnDate] datetime, [PONumber] varchar(255),
    [BillAddr1] varchar(255), [BillAddr2] varchar(255), [BillAddr3] varchar(255), [BillAddr4] varchar(255),
    [BillAddr5] varchar(255), [BillCity] varchar(255), [BillState] varchar(255), [BillPostalCode] varchar(255),
    [BillCountry] varchar(255), [ShipAddr1] varchar(255), [ShipAddr2] varchar(255), [ShipCity] varchar(255),
    [ShipState] varchar(255), [ShipPostalCode] varchar(255), [ShipCountry] varchar(255), [TermsRefId] varchar(50),
    [TermsRefName] varchar(255), [SalesRepRefName] varchar(255), [ShipMethodRefId] varchar(50),
    [ShipMethodRefName] varchar(255), [FOB] varchar(255), [SubTotal] decimal(19,4),
    [SalesTaxPercentage] decimal(19,4), [SalesTaxTotal] decimal(19,4), [TotalAmount] decimal(19,4),
    [CreditRemaining] decimal(19,4), [CurrencyRefID] varchar(50), [CurrencyRefName] varchar(255), [IsPending] bit,
    [IsToBePrinted] bit, [IsToBeEmailed] bit);

CREATE TABLE [tblCreditMemoDetails] (
    [txnId] varchar(50), [LineNbr] int, [TxnLineId] varchar(50), [ItemRefID] varchar(50), [ItemRefName] varchar(255),
    [Desc] varchar(4000), [Quantity] decimal(19,4), [UnitOfMeasure] varchar(255), [Rate] decimal(19,4),
    [ClassRefId] varchar(50), [ClassRefName] varchar(255), [Amount] decimal(19,4), [SalesTaxRefId] varchar(50),
    [SalesTaxRefName] varchar(255));

CREATE TABLE [tblSalesOrders] (
    [TxnId] varchar(50), [EditSequence] varchar(50), [TimeCreated] datetime, [TimeModified] datetime,
    [TxnNumber] varchar(255), [CustomerListId] varchar(50), [CustomerName] varchar(255), [CustomerEmail] varchar(255),
    [ClassListId] varchar(50), [ClassName] varchar(255), [TemplateListId] varchar(50), [TemplateName] varchar(255),
    [TxnDate] datetime, [RefNumber] varchar(50), [ShipAddr1] varchar(255), [ShipAddr2] varchar(255),
    [ShipAddr3] varchar(255), [ShipAddr4] varchar(255), [ShipAddr5] varchar(255), [ShipCity] varchar(255),
    [ShipState] varchar(255), [ShipPostalCode] varchar(255), [ShipCountry] varchar(255),
    [ShipAddrBlock1] varchar(255), [ShipAddrBlock2] varchar(255), [ShipAddrBlock3] varchar(255),
    [ShipAddrBlock4] varchar(255), [ShipAddrBlock5] varchar(255), [BillAddr1] varchar(255), [BillAddr2] varchar(255),
    [BillAddr3] varchar(255), [BillAddr4] varchar(255), [BillAddr5] varchar(255), [BillCity] varchar(255),
    [BillState] varchar(255), [BillPostalCode] varchar(255), [BillCountry] varchar(255),
    [BillAddrBlock1] varchar(255), [BillAddrBlock2] varchar(255), [BillAddrBlock3] varchar(255),
    [BillAddrBlock4] varchar(255), [BillAddrBlock5] varchar(255), [PONumber] varchar(255),
    [TermsRefListId] varchar(50), [TermsRefName] varchar(255), [SalesRepRefListId] varchar(50),
    [SalesRepRefName] varchar(255), [ShipMethodListId] varchar(50), [ShipMethodName] varchar(255), [FOB] varchar(255),
    [ShipDate] datetime, [Subtotal] decimal(19,4), [ItemSalesTaxRefListId] varchar(50),
    [ItemSalesTaxRefName] varchar(255), [SalesTaxPercentage] decimal(19,4), [SalesTaxTotal] decimal(19,4),
    [TotalAmount] decimal(19,4), [CurrencyRefListId] varchar(50), [CurrencyName] varchar(255),
    [ExchangeRate] decimal(19,4), [TotalAmontinHomeCurrency] decimal(19,4), [IsManuallyClosed] bit,
    [IsFullyInvoiced] bit, [Memo] varchar(4000), [CustomerMsgRefListId] varchar(50),
    [CustomerMsgRefName] varchar(255), [IsToBePrinted] bit, [IsToBeEmailed] bit,
    [CustomerSalesTaxCodeRefListId] varchar(50), [CustomerSalesTaxCodeRefName] varchar(255), [Other] varchar(255),
    [ExternalGUID] varchar(50), [ErrMsg] varchar(4000));

CREATE TABLE [tblSalesOrderDetails] (
    [RefNumber] varchar(50), [LineNumber] int, [TxnLineId] varchar(50), [ItemRefListId] varchar(50),
    [ItemRefName] varchar(255), [Desc] varchar(4000), [Quantity] decimal(19,4), [Rate] decimal(19,4),
    [RatePercent] decimal(19,4), [Amount] decimal(19,4), [InventorySiteRefListId] varchar(50),
    [InventorySiteRefName] varchar(255), [Invoiced] bit, [IsManuallyClosed] bit);

CREATE TABLE [tblPurchaseOrders] (
    [TxnId] varchar(50), [EditSequence] varchar(50), [TimeCreated] datetime, [TimeModified] datetime,
    [TxnNumber] varchar(255), [VendorListId] varchar(50), [VendorName] varchar(255), [VendorEmail] varchar(255),
    [ClassListId] varchar(50), [ClassName] varchar(255), [TemplateListId] varchar(50), [TemplateName] varchar(255),
    [TxnDate] datetime, [RefNumber] varchar(50), [ShipToEntityListid] varchar(50), [ShipToEntityName] varchar(255),
    [ShipAddr1] varchar(255), [ShipAddr2] varchar(255), [ShipAddr3] varchar(255), [ShipAddr4] varchar(255),
    [ShipAddr5] varchar(255), [ShipCity] varchar(255), [ShipCountry] varchar(255), [ShipState] varchar(255),
    [ShipPostalCode] varchar(255), [ShipAddrBlock1] varchar(255), [ShipAddrBlock2] varchar(255),
    [ShipAddrBlock3] varchar(255), [ShipAddrBlock4] varchar(255), [ShipAddrBlock5] varchar(255),
    [VendorAddr1] varchar(255), [VendorAddr2] varchar(255), [VendorAddr3] varchar(255), [VendorAddr4] varchar(255),
    [VendorAddr5] varchar(255), [VendorCity] varchar(255), [VendorState] varchar(255),
    [VendorPostalCode] varchar(255), [VendorCountry] varchar(255), [VendorAddrBlock1] varchar(255),
    [VendorAddrBlock2] varchar(255), [VendorAddrBlock3] varchar(255), [VendorAddrBlock4] varchar(255),
    [VendorAddrBlock5] varchar(255), [TermsRefListId] varchar(50), [TermsRefName] varchar(255),
    [ShipMethodListId] varchar(50), [ShipMethodName] varchar(255), [FOB] varchar(255), [ExpectedDate] datetime,
    [TotalAmount] decimal(19,4), [CurrencyRefListId] varchar(50), [CurrencyRefName] varchar(255),
    [ExchangeRate] decimal(19,4), [TotalAmontinHomeCurrency] decimal(19,4), [IsManuallyClosed] bit,
    [IsFullyReceived] bit, [Memo] varchar(4000), [VendorMsg] varchar(4000), [IsToBePrinted] bit, [IsToBeEmailed] bit,
    [Other1] varchar(255), [Other2] varchar(255), [ExternalGUID] varchar(50), [InventorySiteListid] varchar(50),
    [InventorySiteName] varchar(255), [ErrMsg] varchar(4000));

CREATE TABLE [tblPurchaseOrderDetails] (
    [TxnId] varchar(50), [LineNumber] int, [TxnLineId] varchar(50), [RefNumber] varchar(50),
    [ItemRefListId] varchar(50), [ItemRefName] varchar(255), [Desc] varchar(4000), [Quantity] decimal(19,4),
    [UnitofMeasure] varchar(255), [OverrideUOMListID] varchar(50), [OverrideUOMName] varchar(255),
    [Rate] decimal(19,4), [ClassListId] varchar(50), [ClassName] varchar(255), [Amount] decimal(19,4),
    [InventorySiteRefListId] varchar(50), [InventorySiteRefName] varchar(255), [CustomerRefListId] varchar(50),
    [CustomerRefName] varchar(255), [ReceivedQuantity] decimal(19,4), [IsBilled] bit, [IsManuallyClosed] bit,
    [Other1] varchar(255), [Other2] varchar(255), [UnbilledQuantity] decimal(19,4),
    [ManufacturerPartNumber] varchar(255), [ServiceDate] datetime)
;

CREATE VIEW [v_accountlistreport] AS
SELECT a.ActiveFileGUID, a.AccountListID, a.AccountNumber, a.AccountName, a.AccountType, a.FullName,
    a.ParentRefFullName, a.Descr, a.Balance, a.Active, f.CompanyName
FROM tblAccounts a LEFT OUTER JOIN tblFilesInUse f ON f.ActiveFileGUID = a.ActiveFileGUID;

CREATE VIEW [v_CheckDuplicateAcctsNameOnly_FullName] AS
SELECT 'Duplicate Name' AS dupIssue, AccountListID AS accountListId, AccountName AS accountname,
    AccountNumber AS accountnumber, AccountType AS accountType, ParentRefFullName AS parentRefFullName, Descr AS descr
FROM tblAccounts
WHERE FullName IN (SELECT FullName FROM tblAccounts GROUP BY FullName HAVING count(*) > 1);

CREATE VIEW [v_CheckDuplicateAcctsNameOnly_AccountName] AS
SELECT 'Duplicate Name' AS dupIssue, AccountListID AS accountListId, AccountName AS accountname,
    AccountNumber AS accountnumber, AccountType AS accountType, ParentRefFullName AS parentRefFullName, Descr AS descr
FROM tblAccounts
WHERE AccountName IN (SELECT AccountName FROM tblAccounts GROUP BY AccountName HAVING count(*) > 1);

CREATE VIEW [v_CheckDuplicateAcctsDescOnly_FullName] AS
SELECT 'Duplicate Description' AS dupIssue, AccountListID AS accountListId, AccountName AS accountname,
    AccountNumber AS accountnumber, AccountType AS accountType, ParentRefFullName AS parentRefFullName, Descr AS descr
FROM tblAccounts
WHERE (CASE Descr WHEN '' THEN FullName ELSE Descr END) IN (SELECT CASE Descr WHEN '' THEN FullName ELSE Descr END
    FROM tblAccounts GROUP BY CASE Descr WHEN '' THEN FullName ELSE Descr END HAVING count(*) > 1);

CREATE VIEW [v_CheckDuplicateAcctsDescOnly_AccountName] AS
SELECT 'Duplicate Description' AS dupIssue, AccountListID AS accountListId, AccountName AS accountname,
    AccountNumber AS accountnumber, AccountType AS accountType, ParentRefFullName AS parentRefFullName, Descr AS descr
FROM tblAccounts
WHERE (CASE Descr WHEN '' THEN AccountName ELSE Descr END) IN (SELECT CASE Descr WHEN '' THEN AccountName ELSE Descr END
    FROM tblAccounts GROUP BY CASE Descr WHEN '' THEN AccountName ELSE Descr END HAVING count(*) > 1);

CREATE VIEW [v_CheckDuplicateAcctsNameDesc_FullName] AS
SELECT 'Duplicate Name and Description' AS dupIssue, AccountListID AS accountListId, AccountName AS accountname,
    AccountNumber AS accountnumber, AccountType AS accountType, ParentRefFullName AS parentRefFullName, Descr AS descr
FROM tblAccounts
WHERE (CASE Descr WHEN '' THEN FullName ELSE FullName + ' (' + Descr + ')' END) IN (SELECT CASE Descr WHEN '' THEN FullName
    ELSE FullName + ' (' + Descr + ')' END FROM tblAccounts
    GROUP BY CASE Descr WHEN '' THEN FullName ELSE FullName + ' (' + Descr + ')' END HAVING count(*) > 1);

CREATE VIEW [v_CheckDuplicateAcctsNameDesc_AccountName] AS
SELECT 'Duplicate Name and Description' AS dupIssue, AccountListID AS accountListId, AccountName AS accountname,
    AccountNumber AS accountnumber, AccountType AS accountType, ParentRefFullName AS parentRefFullName, Descr AS descr
FROM tblAccounts
WHERE (CASE Descr WHEN '' THEN AccountName ELSE AccountName + ' (' + Descr + ')' END) IN (SELECT CASE Descr WHEN ''
    THEN AccountName ELSE AccountName + ' (' + Descr + ')' END FROM tblAccounts
    GROUP BY CASE Descr WHEN '' THEN AccountName ELSE AccountName + ' (' + Descr + ')' END HAVING count(*) > 1);

CREATE VIEW [v_SQLChartofAccounts] AS
SELECT c.pk, m.ModelNameVersion AS Model, c.ActiveFileGUID, c.AccountListID, t.postingtype AS PostingType,
    c.AccountNumber, c.AccountName, c.AccountType, c.FullName, c.Descr, c.LastUpdated, c.Active,
    r.StandardRollup1 AS [AccountGrouping-A], r.StandardRollup2 AS [AccountGrouping-B],
    r.StandardRollup3 AS [AccountGrouping-C], r.StandardName AS [AccountGrouping-D],
    m.Standardpk AS [AccountGroupA-sort], m.Standardpk AS [AccountGroupB-sort], m.Standardpk AS [AccountGroupC-sort],
    m.Standardpk AS [AccountGroupD-sort],
    CASE WHEN COALESCE(c.ParentRefListId, '') = '' THEN '' ELSE rtrim(ltrim(c.ActiveFileGUID)) + '^' + rtrim(ltrim(c.ParentRefListId)) END AS Parentpk,
    m.Standardpk, r.StandardName AS [Standard Name of category], r.Modelfilter AS statement,
    r.DatalinkAccount AS [Alternate mapping], r.StandardRollup1, r.StandardRollup2, r.StandardRollup3, c.Balance
FROM SQLChartofAccounts c
INNER JOIN SQLmappingdata m ON m.SourceRowPK = c.pk
LEFT OUTER JOIN SQLRollupDef r ON r.ModelName = m.ModelName AND r.ModelVersion = m.ModelVersion AND r.Standardpk = m.Standardpk
LEFT OUTER JOIN SQLAccountTypes t ON t.accounttype = c.AccountType;

CREATE VIEW [v_CYTEZAMappings] AS
SELECT COALESCE(s.RowPkParent, '') AS RowPkParent, s.SourcePk AS Sourcepk, s.RowPk AS Rowpk,
    COALESCE(m.StandardPk, '0') AS StandardPk, s.Description, COALESCE(s.AccountType, '') AS AccountType,
    COALESCE(s.AccountBalance, 0) AS AccountBalance, COALESCE(s.ActiveFlag, 1) AS ActiveFlag,
    COALESCE(r.StandardName, '') AS StandardName, s.ModelFilter,
    CASE WHEN COALESCE(s.RowPkParent, '') <> '' AND NOT EXISTS (SELECT p.RowPk FROM CYTEZAMappingSource p
        LEFT OUTER JOIN CYTEZAMappingData pm ON pm.RowPk = p.RowPk
        WHERE p.RowPk = s.RowPkParent AND COALESCE(pm.StandardPk, '0') = '0') THEN 1 ELSE 0 END AS isOrphaned
FROM CYTEZAMappingSource s
LEFT OUTER JOIN CYTEZAMappingData m ON m.RowPk = s.RowPk
LEFT OUTER JOIN CYTEZARollupDef r ON r.StandardPk = m.StandardPk;

CREATE VIEW [v_CYTEZARollupDef_Model] AS
SELECT RowPkParent, Rowpk, Description, Level FROM (
    SELECT DISTINCT '' AS RowPkParent, [Standard-Rollup-1] AS Rowpk, [Standard-Rollup-1] AS Description, '1' AS Level
    FROM CYTEZARollupDef WHERE COALESCE([Standard-Rollup-1], '') <> ''
    UNION ALL
    SELECT DISTINCT [Standard-Rollup-1], [Standard-Rollup-2], [Standard-Rollup-2], '2' FROM CYTEZARollupDef
    WHERE COALESCE([Standard-Rollup-1], '') <> '' AND COALESCE([Standard-Rollup-2], '') <> ''
    UNION ALL
    SELECT DISTINCT [Standard-Rollup-2], [Standard-Rollup-3], [Standard-Rollup-3], '3' FROM CYTEZARollupDef
    WHERE COALESCE([Standard-Rollup-2], '') <> '' AND COALESCE([Standard-Rollup-3], '') <> ''
    UNION ALL
    SELECT CASE WHEN COALESCE([Standard-Rollup-3], '') <> '' THEN [Standard-Rollup-3]
        WHEN COALESCE([Standard-Rollup-2], '') <> '' THEN [Standard-Rollup-2] ELSE COALESCE([Standard-Rollup-1], '') END,
        StandardPk, StandardName, '4' FROM CYTEZARollupDef) x
ORDER BY Level;

CREATE VIEW [v_CYTEZARollupDef_Mapped] AS
SELECT RowPkParent, Rowpk, Description, Accttype, ModelFilter, isModel, isUpdateable FROM (
    SELECT DISTINCT 1 AS lvl, '' AS RowPkParent, [Standard-Rollup-1] AS Rowpk, [Standard-Rollup-1] AS Description,
        'Parent' AS Accttype, ModelFilter, 1 AS isModel, 0 AS isUpdateable
    FROM CYTEZARollupDef WHERE COALESCE([Standard-Rollup-1], '') <> ''
    UNION ALL
    SELECT DISTINCT 2, [Standard-Rollup-1], [Standard-Rollup-2], [Standard-Rollup-2], 'Parent', ModelFilter, 1, 0
    FROM CYTEZARollupDef WHERE COALESCE([Standard-Rollup-1], '') <> '' AND COALESCE([Standard-Rollup-2], '') <> ''
    UNION ALL
    SELECT DISTINCT 3, [Standard-Rollup-2], [Standard-Rollup-3], [Standard-Rollup-3], 'Parent', ModelFilter, 1, 0
    FROM CYTEZARollupDef WHERE COALESCE([Standard-Rollup-2], '') <> '' AND COALESCE([Standard-Rollup-3], '') <> ''
    UNION ALL
    SELECT 4, CASE WHEN COALESCE([Standard-Rollup-3], '') <> '' THEN [Standard-Rollup-3]
        WHEN COALESCE([Standard-Rollup-2], '') <> '' THEN [Standard-Rollup-2] ELSE COALESCE([Standard-Rollup-1], '') END,
        StandardPk, StandardName, 'Parent', ModelFilter, 1, 1 FROM CYTEZARollupDef
    UNION ALL
    SELECT 5, m.StandardPk, m.RowPk, s.Description, s.AccountType, r.ModelFilter, 0, 1
    FROM CYTEZAMappingData m
    INNER JOIN CYTEZARollupDef r ON r.StandardPk = m.StandardPk
    INNER JOIN CYTEZAMappingSource s ON s.RowPk = m.RowPk) x
ORDER BY lvl;

CREATE VIEW [v_CYTEZACurrentModel] AS
SELECT d.Sourcepk, md.ModelName AS Modelname, d.SourceType + '^' + d.SQLSourceName AS SourceName
FROM CYTEZADataSource d, CYTEZAModelData md;

CREATE VIEW [v_CYTEZAQuickBooksAcctTransformation] AS
SELECT m.RowPk AS QQUBELinktoID, m.ModelName, m.ModelVersion, m.StandardPk AS ReportlineID, r.StandardName AS ReportLineDesc,
    r.ModelFilter AS Modelfilter, r.AlternateMapping AS userDefined, r.[Standard-Rollup-1] AS Rollup1,
    r.[Standard-Rollup-2] AS Rollup2, r.[Standard-Rollup-3] AS Rollup3, r.ActiveFlag, m.SourceName, s.Description AS AccountName
FROM CYTEZAMappingData m
LEFT OUTER JOIN CYTEZARollupDef r ON r.StandardPk = m.StandardPk
LEFT OUTER JOIN CYTEZAMappingSource s ON s.RowPk = m.RowPk;

CREATE VIEW [v_AHAQQubeAcctTransformation] AS
SELECT m.RowPk AS QQUBELinktoID, m.ModelName, m.ModelVersion, m.StandardPk AS ReportlineID, r.StandardName AS ReportLineDesc,
    r.ModelFilter AS Modelfilter, r.AlternateMapping AS userDefined, r.[Standard-Rollup-1] AS Rollup1,
    r.[Standard-Rollup-2] AS Rollup2, r.[Standard-Rollup-3] AS Rollup3, r.ActiveFlag, m.SourceName, s.Description AS AccountName
FROM CYTEZAMappingData m
LEFT OUTER JOIN CYTEZARollupDef r ON r.StandardPk = m.StandardPk
LEFT OUTER JOIN CYTEZAMappingSource s ON s.RowPk = m.RowPk;

CREATE VIEW [v_AHAQQubeCompTransformation] AS
SELECT m.RowPk AS QQUBELinktoID, m.ModelName, m.ModelVersion, m.StandardPk AS ReportlineID, r.StandardName AS ReportLineDesc,
    r.ModelFilter AS Modelfilter, r.AlternateMapping AS userDefined, r.[Standard-Rollup-1] AS Rollup1,
    r.[Standard-Rollup-2] AS Rollup2, r.[Standard-Rollup-3] AS Rollup3, r.ActiveFlag, m.SourceName
FROM CYTEZAMappingData m
LEFT OUTER JOIN CYTEZARollupDef r ON r.StandardPk = m.StandardPk;

CREATE VIEW [v_StandardCOAMappings] AS
SELECT a.AccountListID AS AccountListId, a.FullName AS AccountFullName, a.AccountType, a.Descr, a.Balance, a.AccountNumber,
    m.StandardAccountNum AS StandardAccountnum, m.ModelId, m.ActiveFileGUID AS ActivefileGUID
FROM StandardCOAMapping m
INNER JOIN tblAccounts a ON a.ActiveFileGUID = m.ActiveFileGUID AND a.AccountListID = m.AccountListid
