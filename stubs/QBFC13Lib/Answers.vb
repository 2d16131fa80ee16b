' Stand-in for QuickBooks Desktop's SDK (QBFC13Lib), written from the program's calls: the
' objects of the answers (…Ret and …RetList), with only the members the program reads. A member
' is Nothing when the company file (or the computed answer) has no such element.

Namespace QBFC13Lib

    Public Class IQBBaseRef : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property FullName As QBStr = Str("FullName")
        ''' <summary>
        ''' ContactName and ContactValue sit on the shared reference type here. In QBFC they belong
        ''' to the separate additional-contact reference, and IQBBaseRef carries only ListID and
        ''' FullName. Because of this, every reference in this stub has these two members, and
        ''' IContactsRet.AdditionalContactRefList can be a plain list of IQBBaseRef.
        ''' </summary>
        Public ReadOnly Property ContactName As QBStr = Str("ContactName")
        Public ReadOnly Property ContactValue As QBStr = Str("ContactValue")
    End Class
    Public Class ICustomerRef : Inherits IQBBaseRef
    End Class
    Public Class IAddress : Inherits QBNode
        Public ReadOnly Property Addr1 As QBStr = Str("Addr1")
        Public ReadOnly Property Addr2 As QBStr = Str("Addr2")
        Public ReadOnly Property Addr3 As QBStr = Str("Addr3")
        Public ReadOnly Property Addr4 As QBStr = Str("Addr4")
        Public ReadOnly Property Addr5 As QBStr = Str("Addr5")
        Public ReadOnly Property City As QBStr = Str("City")
        Public ReadOnly Property State As QBStr = Str("State")
        Public ReadOnly Property PostalCode As QBStr = Str("PostalCode")
        Public ReadOnly Property Country As QBStr = Str("Country")
        Public ReadOnly Property Note As QBStr = Str("Note")
    End Class
    Public Class IShipToAddress : Inherits IAddress
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property DefaultShipTo As QBBool = Bool("DefaultShipTo")
    End Class
    Public Class IShipToAddressList : Inherits QBList(Of IShipToAddress)
    End Class
    Public Class IDataExtRet : Inherits QBNode
        Public ReadOnly Property OwnerID As QBStr = Str("OwnerID")
        Public ReadOnly Property DataExtName As QBStr = Str("DataExtName")
        Public ReadOnly Property DataExtType As QBValue(Of ENDataExtType) = Enm(Of ENDataExtType)("DataExtType")
        Public ReadOnly Property DataExtValue As QBStr = Str("DataExtValue")
    End Class

    Public Class IHostRet : Inherits QBNode
        Public ReadOnly Property ProductName As QBStr = Str("ProductName")
        Public ReadOnly Property MajorVersion As QBStr = Str("MajorVersion")
        Public ReadOnly Property MinorVersion As QBStr = Str("MinorVersion")
        Public ReadOnly Property Country As QBStr = Str("Country")
        Public ReadOnly Property IsAutomaticLogin As QBBool = Bool("IsAutomaticLogin")
        Public ReadOnly Property QBFileMode As QBStr = Str("QBFileMode")
    End Class
    Public Class ICompanyRet : Inherits QBNode
        Public ReadOnly Property CompanyName As QBStr = Str("CompanyName")
        Public ReadOnly Property IsSampleCompany As QBBool = Bool("IsSampleCompany")
        Public ReadOnly Property EIN As QBStr = Str("EIN")
        Public ReadOnly Property DataExtRetList As QBList(Of IDataExtRet) = Ls(Of QBList(Of IDataExtRet))("DataExtRetList")
    End Class
    Public Class IPreferencesRet : Inherits QBNode
        Public ReadOnly Property AccountingPreferences As IAccountingPreferences = Nd(Of IAccountingPreferences)("AccountingPreferences")
        Public ReadOnly Property MultiCurrencyPreferences As IMultiCurrencyPreferences = Nd(Of IMultiCurrencyPreferences)("MultiCurrencyPreferences")
        Public ReadOnly Property ReportsPreferences As IReportsPreferences = Nd(Of IReportsPreferences)("ReportsPreferences")
    End Class
    Public Class IAccountingPreferences : Inherits QBNode
        Public ReadOnly Property IsUsingAccountNumbers As QBBool = Bool("IsUsingAccountNumbers")
        Public ReadOnly Property IsRequiringAccounts As QBBool = Bool("IsRequiringAccounts")
        Public ReadOnly Property IsUsingClassTracking As QBBool = Bool("IsUsingClassTracking")
        Public ReadOnly Property IsUsingAuditTrail As QBBool = Bool("IsUsingAuditTrail")
        Public ReadOnly Property ClosingDate As QBDate = Dat("ClosingDate")
    End Class
    Public Class IMultiCurrencyPreferences : Inherits QBNode
        Public ReadOnly Property HomeCurrencyRef As IQBBaseRef = Nd(Of IQBBaseRef)("HomeCurrencyRef")
    End Class
    Public Class IReportsPreferences : Inherits QBNode
        Public ReadOnly Property SummaryReportBasis As QBValue(Of ENReportBasis) = Enm(Of ENReportBasis)("SummaryReportBasis")
    End Class

    Public Class IDataExtDefRet : Inherits QBNode
        Public ReadOnly Property OwnerID As QBStr = Str("OwnerID")
        Public ReadOnly Property DataExtID As QBInt = Int("DataExtID")
        Public ReadOnly Property DataExtName As QBStr = Str("DataExtName")
        Public ReadOnly Property DataExtType As QBValue(Of ENDataExtType) = Enm(Of ENDataExtType)("DataExtType")
        Public ReadOnly Property AssignToObjectList As IENAssignToObjectList = Ls(Of IENAssignToObjectList)("AssignToObjectList")
        Public ReadOnly Property DataExtListRequire As QBBool = Bool("DataExtListRequire")
        Public ReadOnly Property DataExtTxnRequire As QBBool = Bool("DataExtTxnRequire")
        Public ReadOnly Property DataExtFormatString As QBStr = Str("DataExtFormatString")
    End Class
    Public Class IDataExtDefRetList : Inherits QBList(Of IDataExtDefRet)
    End Class
    Public Class IENAssignToObjectList : Inherits QBValueList(Of ENAssignToObject)
    End Class

    Public Class IAccountRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property FullName As QBStr = Str("FullName")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property ParentRef As IQBBaseRef = Nd(Of IQBBaseRef)("ParentRef")
        Public ReadOnly Property AccountType As QBValue(Of ENAccountType) = Enm(Of ENAccountType)("AccountType")
        Public ReadOnly Property SpecialAccountType As QBStr = Str("SpecialAccountType")
        Public ReadOnly Property IsTaxAccount As QBBool = Bool("IsTaxAccount")
        Public ReadOnly Property AccountNumber As QBStr = Str("AccountNumber")
        Public ReadOnly Property BankNumber As QBStr = Str("BankNumber")
        Public ReadOnly Property Desc As QBStr = Str("Desc")
        Public ReadOnly Property Balance As QBNum = Num("Balance")
        Public ReadOnly Property TotalBalance As QBNum = Num("TotalBalance")
        Public ReadOnly Property SalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxCodeRef")
        Public ReadOnly Property TaxLineInfoRet As ITaxLineInfoRet = Nd(Of ITaxLineInfoRet)("TaxLineInfoRet")
        Public ReadOnly Property CashFlowClassification As QBStr = Str("CashFlowClassification")
        Public ReadOnly Property CurrencyRef As IQBBaseRef = Nd(Of IQBBaseRef)("CurrencyRef")
    End Class
    Public Class ITaxLineInfoRet : Inherits QBNode
        Public ReadOnly Property TaxLineID As QBInt = Int("TaxLineID")
        Public ReadOnly Property TaxLineName As QBStr = Str("TaxLineName")
    End Class
    Public Class IAccountRetList : Inherits QBList(Of IAccountRet)
    End Class

    Public Class IReportRet : Inherits QBNode
        Public ReadOnly Property ReportData As IReportData = Nd(Of IReportData)("ReportData")
    End Class
    Public Class IReportData : Inherits QBNode
        Public ReadOnly Property ORReportDataList As QBList(Of IORReportData) = Ls(Of QBList(Of IORReportData))("ORReportDataList")
    End Class
    Public Class IORReportData : Inherits QBNode
        Public ReadOnly Property TextRow As IColData = Nd(Of IColData)("TextRow")
        Public ReadOnly Property SubtotalRow As IDataRow = Nd(Of IDataRow)("SubtotalRow")
        Public ReadOnly Property DataRow As IDataRow = Nd(Of IDataRow)("DataRow")
    End Class
    Public Class IDataRow : Inherits QBNode
        Public ReadOnly Property RowData As IColData = Nd(Of IColData)("RowData")
        Public ReadOnly Property ColDataList As QBList(Of IColData) = Ls(Of QBList(Of IColData))("ColDataList")
    End Class
    Public Class IColData : Inherits QBNode
        Public ReadOnly Property colID As QBInt = Int("colID")
        Public ReadOnly Property value As QBStr = Str("value")
    End Class

    Public Class IJournalEntryRet : Inherits QBNode
        Public ReadOnly Property TxnID As QBStr = Str("TxnID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property TxnNumber As QBInt = Int("TxnNumber")
        Public ReadOnly Property TxnDate As QBDate = Dat("TxnDate")
        Public ReadOnly Property RefNumber As QBStr = Str("RefNumber")
        Public ReadOnly Property IsAdjustment As QBBool = Bool("IsAdjustment")
        Public ReadOnly Property ORJournalLineList As QBList(Of IORJournalLine) = Ls(Of QBList(Of IORJournalLine))("ORJournalLineList")
        Public ReadOnly Property DataExtRetList As QBList(Of IDataExtRet) = Ls(Of QBList(Of IDataExtRet))("DataExtRetList")
    End Class
    Public Class IORJournalLine : Inherits QBNode
        Public ReadOnly Property JournalDebitLine As IJournalLine = Nd(Of IJournalLine)("JournalDebitLine")
        Public ReadOnly Property JournalCreditLine As IJournalLine = Nd(Of IJournalLine)("JournalCreditLine")
    End Class
    Public Class IJournalLine : Inherits QBNode
        Public ReadOnly Property TxnLineID As QBStr = Str("TxnLineID")
        Public ReadOnly Property AccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("AccountRef")
        Public ReadOnly Property Amount As QBNum = Num("Amount")
        Public ReadOnly Property Memo As QBStr = Str("Memo")
        Public ReadOnly Property EntityRef As IQBBaseRef = Nd(Of IQBBaseRef)("EntityRef")
        Public ReadOnly Property ClassRef As IQBBaseRef = Nd(Of IQBBaseRef)("ClassRef")
        Public ReadOnly Property BillableStatus As QBValue(Of ENBillableStatus) = Enm(Of ENBillableStatus)("BillableStatus")
    End Class

    Public Class ITransactionRet : Inherits QBNode
        Public ReadOnly Property TxnType As QBStr = Str("TxnType")
        Public ReadOnly Property TxnID As QBStr = Str("TxnID")
        Public ReadOnly Property TxnLineID As QBStr = Str("TxnLineID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EntityRef As IQBBaseRef = Nd(Of IQBBaseRef)("EntityRef")
        Public ReadOnly Property AccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("AccountRef")
        Public ReadOnly Property TxnDate As QBDate = Dat("TxnDate")
        Public ReadOnly Property RefNumber As QBStr = Str("RefNumber")
        Public ReadOnly Property Amount As QBNum = Num("Amount")
        Public ReadOnly Property CurrencyRef As IQBBaseRef = Nd(Of IQBBaseRef)("CurrencyRef")
        Public ReadOnly Property ExchangeRate As QBNum = Num("ExchangeRate")
        Public ReadOnly Property AmountInHomeCurrency As QBNum = Num("AmountInHomeCurrency")
        Public ReadOnly Property Memo As QBStr = Str("Memo")
    End Class
    Public Class ITransactionRetList : Inherits QBList(Of ITransactionRet)
    End Class

    Public Class IListDeletedRet : Inherits QBNode
        Public ReadOnly Property ListDelType As QBValue(Of ENListDelType) = Enm(Of ENListDelType)("ListDelType")
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeDeleted As QBDate = Dat("TimeDeleted")
        Public ReadOnly Property FullName As QBStr = Str("FullName")
    End Class
    Public Class IListDeletedRetList : Inherits QBList(Of IListDeletedRet)
    End Class

    Public Class ISalesRepRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Initial As QBStr = Str("Initial")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property SalesRepEntityRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesRepEntityRef")
    End Class
    Public Class ISalesRepRetList : Inherits QBList(Of ISalesRepRet)
    End Class

    Public Class IEmployeeRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property Salutation As QBStr = Str("Salutation")
        Public ReadOnly Property FirstName As QBStr = Str("FirstName")
        Public ReadOnly Property MiddleName As QBStr = Str("MiddleName")
        Public ReadOnly Property LastName As QBStr = Str("LastName")
        Public ReadOnly Property JobTitle As QBStr = Str("JobTitle")
        Public ReadOnly Property SupervisorRef As IQBBaseRef = Nd(Of IQBBaseRef)("SupervisorRef")
        Public ReadOnly Property Department As QBStr = Str("Department")
        Public ReadOnly Property EmployeeType As QBStr = Str("EmployeeType")
        Public ReadOnly Property AccountNumber As QBStr = Str("AccountNumber")
        Public ReadOnly Property DataExtRetList As QBList(Of IDataExtRet) = Ls(Of QBList(Of IDataExtRet))("DataExtRetList")
    End Class
    Public Class IEmployeeRetList : Inherits QBList(Of IEmployeeRet)
    End Class

    Public Class IPayrollItemNonWageRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property NonWageType As QBStr = Str("NonWageType")
        Public ReadOnly Property ExpenseAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("ExpenseAccountRef")
        Public ReadOnly Property LiabilityAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("LiabilityAccountRef")
    End Class
    Public Class IPayrollItemNonWageRetList : Inherits QBList(Of IPayrollItemNonWageRet)
    End Class

    Public Class IContactsRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Contact As QBStr = Str("Contact")
        Public ReadOnly Property Salutation As QBStr = Str("Salutation")
        Public ReadOnly Property FirstName As QBStr = Str("FirstName")
        Public ReadOnly Property MiddleName As QBStr = Str("MiddleName")
        Public ReadOnly Property LastName As QBStr = Str("LastName")
        Public ReadOnly Property JobTitle As QBStr = Str("JobTitle")
        Public ReadOnly Property AdditionalContactRefList As QBList(Of IQBBaseRef) = Ls(Of QBList(Of IQBBaseRef))("AdditionalContactRefList")
    End Class
    Public Class IContactsRetList : Inherits QBList(Of IContactsRet)
        ''' <summary>
        ''' The list has a ContactsRetList property that returns the list itself. QBFC's
        ''' IContactsRetList has no such member; it exposes the contacts only through Count and
        ''' GetAt.
        ''' </summary>
        Public ReadOnly Property ContactsRetList As IContactsRetList = Me
    End Class

    Public Class ICustomerRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property FullName As QBStr = Str("FullName")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property ClassRef As IQBBaseRef = Nd(Of IQBBaseRef)("ClassRef")
        Public ReadOnly Property ParentRef As IQBBaseRef = Nd(Of IQBBaseRef)("ParentRef")
        Public ReadOnly Property Sublevel As QBInt = Int("Sublevel")
        Public ReadOnly Property CompanyName As QBStr = Str("CompanyName")
        Public ReadOnly Property Salutation As QBStr = Str("Salutation")
        Public ReadOnly Property FirstName As QBStr = Str("FirstName")
        Public ReadOnly Property MiddleName As QBStr = Str("MiddleName")
        Public ReadOnly Property LastName As QBStr = Str("LastName")
        Public ReadOnly Property JobTitle As QBStr = Str("JobTitle")
        Public ReadOnly Property BillAddress As IAddress = Nd(Of IAddress)("BillAddress")
        Public ReadOnly Property BillAddressBlock As IAddress = Nd(Of IAddress)("BillAddressBlock")
        Public ReadOnly Property ShipAddress As IAddress = Nd(Of IAddress)("ShipAddress")
        Public ReadOnly Property ShipAddressBlock As IAddress = Nd(Of IAddress)("ShipAddressBlock")
        Public ReadOnly Property ShipToAddressList As IShipToAddressList = Ls(Of IShipToAddressList)("ShipToAddressList")
        Public ReadOnly Property Phone As QBStr = Str("Phone")
        Public ReadOnly Property AltPhone As QBStr = Str("AltPhone")
        Public ReadOnly Property Fax As QBStr = Str("Fax")
        Public ReadOnly Property Email As QBStr = Str("Email")
        Public ReadOnly Property Contact As QBStr = Str("Contact")
        Public ReadOnly Property AltContact As QBStr = Str("AltContact")
        Public ReadOnly Property CustomerTypeRef As IQBBaseRef = Nd(Of IQBBaseRef)("CustomerTypeRef")
        Public ReadOnly Property TermsRef As IQBBaseRef = Nd(Of IQBBaseRef)("TermsRef")
        Public ReadOnly Property SalesRepRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesRepRef")
        Public ReadOnly Property Balance As QBNum = Num("Balance")
        Public ReadOnly Property TotalBalance As QBNum = Num("TotalBalance")
        Public ReadOnly Property SalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxCodeRef")
        Public ReadOnly Property ItemSalesTaxRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemSalesTaxRef")
        Public ReadOnly Property ResaleNumber As QBStr = Str("ResaleNumber")
        Public ReadOnly Property AccountNumber As QBStr = Str("AccountNumber")
        Public ReadOnly Property CreditLimit As QBNum = Num("CreditLimit")
        Public ReadOnly Property PreferredPaymentMethodRef As IQBBaseRef = Nd(Of IQBBaseRef)("PreferredPaymentMethodRef")
        Public ReadOnly Property CreditCardInfo As ICreditCardInfo = Nd(Of ICreditCardInfo)("CreditCardInfo")
        Public ReadOnly Property JobStatus As QBStr = Str("JobStatus")
        Public ReadOnly Property JobStartDate As QBDate = Dat("JobStartDate")
        Public ReadOnly Property JobProjectedEndDate As QBDate = Dat("JobProjectedEndDate")
        Public ReadOnly Property JobEndDate As QBDate = Dat("JobEndDate")
        Public ReadOnly Property JobDesc As QBStr = Str("JobDesc")
        Public ReadOnly Property JobTypeRef As IQBBaseRef = Nd(Of IQBBaseRef)("JobTypeRef")
        Public ReadOnly Property Notes As QBStr = Str("Notes")
        Public ReadOnly Property DataExtRetList As QBList(Of IDataExtRet) = Ls(Of QBList(Of IDataExtRet))("DataExtRetList")
    End Class
    Public Class ICreditCardInfo : Inherits QBNode
        Public ReadOnly Property CreditCardNumber As QBStr = Str("CreditCardNumber")
        Public ReadOnly Property ExpirationMonth As QBInt = Int("ExpirationMonth")
        Public ReadOnly Property ExpirationYear As QBInt = Int("ExpirationYear")
        Public ReadOnly Property NameOnCard As QBStr = Str("NameOnCard")
        Public ReadOnly Property CreditCardAddress As QBStr = Str("CreditCardAddress")
        Public ReadOnly Property CreditCardPostalCode As QBStr = Str("CreditCardPostalCode")
    End Class
    Public Class ICustomerRetList : Inherits QBList(Of ICustomerRet)
    End Class

    Public Class IVendorRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property ClassRef As IQBBaseRef = Nd(Of IQBBaseRef)("ClassRef")
        Public ReadOnly Property CompanyName As QBStr = Str("CompanyName")
        Public ReadOnly Property Salutation As QBStr = Str("Salutation")
        Public ReadOnly Property FirstName As QBStr = Str("FirstName")
        Public ReadOnly Property MiddleName As QBStr = Str("MiddleName")
        Public ReadOnly Property LastName As QBStr = Str("LastName")
        Public ReadOnly Property JobTitle As QBStr = Str("JobTitle")
        Public ReadOnly Property VendorAddress As IAddress = Nd(Of IAddress)("VendorAddress")
        Public ReadOnly Property ShipAddress As IAddress = Nd(Of IAddress)("ShipAddress")
        Public ReadOnly Property Phone As QBStr = Str("Phone")
        Public ReadOnly Property AltPhone As QBStr = Str("AltPhone")
        Public ReadOnly Property Fax As QBStr = Str("Fax")
        Public ReadOnly Property Email As QBStr = Str("Email")
        Public ReadOnly Property Cc As QBStr = Str("Cc")
        Public ReadOnly Property Contact As QBStr = Str("Contact")
        Public ReadOnly Property AltContact As QBStr = Str("AltContact")
        Public ReadOnly Property VendorTypeRef As IQBBaseRef = Nd(Of IQBBaseRef)("VendorTypeRef")
        Public ReadOnly Property TermsRef As IQBBaseRef = Nd(Of IQBBaseRef)("TermsRef")
        Public ReadOnly Property CreditLimit As QBNum = Num("CreditLimit")
        Public ReadOnly Property VendorTaxIdent As QBStr = Str("VendorTaxIdent")
        Public ReadOnly Property IsVendorEligibleFor1099 As QBBool = Bool("IsVendorEligibleFor1099")
        Public ReadOnly Property AccountNumber As QBStr = Str("AccountNumber")
        Public ReadOnly Property BillingRateRef As IQBBaseRef = Nd(Of IQBBaseRef)("BillingRateRef")
        Public ReadOnly Property Balance As QBNum = Num("Balance")
        Public ReadOnly Property CurrencyRef As IQBBaseRef = Nd(Of IQBBaseRef)("CurrencyRef")
        Public ReadOnly Property SalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxCodeRef")
        Public ReadOnly Property SalesTaxCountry As QBStr = Str("SalesTaxCountry")
        Public ReadOnly Property IsSalesTaxAgency As QBBool = Bool("IsSalesTaxAgency")
        Public ReadOnly Property SalesTaxReturnRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxReturnRef")
        Public ReadOnly Property TaxRegistrationNumber As QBStr = Str("TaxRegistrationNumber")
        Public ReadOnly Property ReportingPeriod As QBStr = Str("ReportingPeriod")
        Public ReadOnly Property IsTaxTrackedOnPurchases As QBBool = Bool("IsTaxTrackedOnPurchases")
        Public ReadOnly Property TaxOnPurchasesAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("TaxOnPurchasesAccountRef")
        Public ReadOnly Property IsTaxTrackedOnSales As QBBool = Bool("IsTaxTrackedOnSales")
        Public ReadOnly Property TaxOnSalesAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("TaxOnSalesAccountRef")
        Public ReadOnly Property IsTaxOnTax As QBBool = Bool("IsTaxOnTax")
        Public ReadOnly Property ContactsRetList As IContactsRetList = Ls(Of IContactsRetList)("ContactsRetList")
        Public ReadOnly Property DataExtRetList As QBList(Of IDataExtRet) = Ls(Of QBList(Of IDataExtRet))("DataExtRetList")
    End Class
    Public Class IVendorRetList : Inherits QBList(Of IVendorRet)
    End Class

    ' Item answers. ORSalesPurchase holds either SalesOrPurchase or SalesAndPurchase.
    Public Class IORSalesPurchase : Inherits QBNode
        Public ReadOnly Property SalesOrPurchase As ISalesOrPurchase = Nd(Of ISalesOrPurchase)("SalesOrPurchase")
        Public ReadOnly Property SalesAndPurchase As ISalesAndPurchase = Nd(Of ISalesAndPurchase)("SalesAndPurchase")
    End Class
    Public Class ISalesOrPurchase : Inherits QBNode
        Public ReadOnly Property Desc As QBStr = Str("Desc")
        Public ReadOnly Property ORPrice As IORPrice = Nd(Of IORPrice)("ORPrice")
        Public ReadOnly Property AccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("AccountRef")
    End Class
    Public Class IORPrice : Inherits QBNode
        Public ReadOnly Property Price As QBNum = Num("Price")
        Public ReadOnly Property PricePercent As QBNum = Num("PricePercent")
    End Class
    Public Class ISalesAndPurchase : Inherits QBNode
        Public ReadOnly Property SalesDesc As QBStr = Str("SalesDesc")
        Public ReadOnly Property SalesPrice As QBNum = Num("SalesPrice")
        Public ReadOnly Property IncomeAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("IncomeAccountRef")
        Public ReadOnly Property PurchaseDesc As QBStr = Str("PurchaseDesc")
        Public ReadOnly Property PurchaseCost As QBNum = Num("PurchaseCost")
        Public ReadOnly Property ExpenseAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("ExpenseAccountRef")
        Public ReadOnly Property PrefVendorRef As IQBBaseRef = Nd(Of IQBBaseRef)("PrefVendorRef")
    End Class

    ' Members shared by the item answers.
    Public Class IItemRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property BarCodeValue As QBStr = Str("BarCodeValue")
        Public ReadOnly Property ClassRef As IQBBaseRef = Nd(Of IQBBaseRef)("ClassRef")
    End Class
    Public Class IItemServiceRet : Inherits IItemRet
        Public ReadOnly Property FullName As QBStr = Str("FullName")
        Public ReadOnly Property ParentRef As IQBBaseRef = Nd(Of IQBBaseRef)("ParentRef")
        Public ReadOnly Property Sublevel As QBInt = Int("Sublevel")
        Public ReadOnly Property UnitOfMeasureSetRef As IQBBaseRef = Nd(Of IQBBaseRef)("UnitOfMeasureSetRef")
        Public ReadOnly Property SalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxCodeRef")
        Public ReadOnly Property ORSalesPurchase As IORSalesPurchase = Nd(Of IORSalesPurchase)("ORSalesPurchase")
    End Class
    Public Class IItemNonInventoryRet : Inherits IItemServiceRet
        Public ReadOnly Property ManufacturerPartNumber As QBStr = Str("ManufacturerPartNumber")
        Public ReadOnly Property ExternalGUID As QBStr = Str("ExternalGUID")
    End Class
    Public Class IItemNonInventoryRetList : Inherits QBList(Of IItemNonInventoryRet)
    End Class
    Public Class IItemOtherChargeRet : Inherits IItemRet
        Public ReadOnly Property FullName As QBStr = Str("FullName")
        Public ReadOnly Property ParentRef As IQBBaseRef = Nd(Of IQBBaseRef)("ParentRef")
        Public ReadOnly Property Sublevel As QBInt = Int("Sublevel")
        Public ReadOnly Property SalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxCodeRef")
        Public ReadOnly Property SpecialItemType As QBStr = Str("SpecialItemType")
        Public ReadOnly Property ORSalesPurchase As IORSalesPurchase = Nd(Of IORSalesPurchase)("ORSalesPurchase")
    End Class
    Public Class IItemSalesTaxRet : Inherits IItemRet
        Public ReadOnly Property TaxRate As QBNum = Num("TaxRate")
        Public ReadOnly Property TaxVendorRef As IQBBaseRef = Nd(Of IQBBaseRef)("TaxVendorRef")
    End Class
    Public Class IItemInventoryRet : Inherits IItemRet
        Public ReadOnly Property FullName As QBStr = Str("FullName")
        Public ReadOnly Property ParentRef As IQBBaseRef = Nd(Of IQBBaseRef)("ParentRef")
        Public ReadOnly Property Sublevel As QBInt = Int("Sublevel")
        Public ReadOnly Property ManufacturerPartNumber As QBStr = Str("ManufacturerPartNumber")
        Public ReadOnly Property UnitOfMeasureSetRef As IQBBaseRef = Nd(Of IQBBaseRef)("UnitOfMeasureSetRef")
        Public ReadOnly Property SalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxCodeRef")
        Public ReadOnly Property SalesDesc As QBStr = Str("SalesDesc")
        Public ReadOnly Property SalesPrice As QBNum = Num("SalesPrice")
        Public ReadOnly Property IncomeAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("IncomeAccountRef")
        Public ReadOnly Property PurchaseDesc As QBStr = Str("PurchaseDesc")
        Public ReadOnly Property PurchaseCost As QBNum = Num("PurchaseCost")
        Public ReadOnly Property COGSAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("COGSAccountRef")
        Public ReadOnly Property PrefVendorRef As IQBBaseRef = Nd(Of IQBBaseRef)("PrefVendorRef")
        Public ReadOnly Property AssetAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("AssetAccountRef")
        Public ReadOnly Property ReorderPoint As QBNum = Num("ReorderPoint")
        Public ReadOnly Property Max As QBNum = Num("Max")
        Public ReadOnly Property QuantityOnHand As QBNum = Num("QuantityOnHand")
        Public ReadOnly Property AverageCost As QBNum = Num("AverageCost")
        Public ReadOnly Property QuantityOnOrder As QBNum = Num("QuantityOnOrder")
        Public ReadOnly Property QuantityOnSalesOrder As QBNum = Num("QuantityOnSalesOrder")
        Public ReadOnly Property ExternalGUID As QBStr = Str("ExternalGUID")
    End Class
    Public Class IItemInventoryAssemblyRet : Inherits IItemInventoryRet
        Public ReadOnly Property IsTaxIncluded As QBBool = Bool("IsTaxIncluded")
        Public ReadOnly Property PurchaseTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("PurchaseTaxCodeRef")
        Public ReadOnly Property BuildPoint As QBNum = Num("BuildPoint")
        Public ReadOnly Property ItemInventoryAssemblyLineList As QBList(Of IItemInventoryAssemblyLine) = Ls(Of QBList(Of IItemInventoryAssemblyLine))("ItemInventoryAssemblyLineList")
    End Class
    Public Class IItemInventoryAssemblyLine : Inherits QBNode
        Public ReadOnly Property ItemInventoryRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemInventoryRef")
        Public ReadOnly Property Quantity As QBNum = Num("Quantity")
    End Class
    Public Class IItemInventoryAssemblyRetList : Inherits QBList(Of IItemInventoryAssemblyRet)
    End Class
    Public Class IItemGroupRet : Inherits IItemRet
        Public ReadOnly Property ItemDesc As QBStr = Str("ItemDesc")
        Public ReadOnly Property UnitOfMeasureSetRef As IQBBaseRef = Nd(Of IQBBaseRef)("UnitOfMeasureSetRef")
        Public ReadOnly Property IsPrintItemsInGroup As QBBool = Bool("IsPrintItemsInGroup")
        Public ReadOnly Property SpecialItemType As QBStr = Str("SpecialItemType")
        Public ReadOnly Property ExternalGUID As QBStr = Str("ExternalGUID")
        Public ReadOnly Property ItemGroupLineList As QBList(Of IItemGroupLine) = Ls(Of QBList(Of IItemGroupLine))("ItemGroupLineList")
    End Class
    Public Class IItemGroupLine : Inherits QBNode
        Public ReadOnly Property ItemRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemRef")
        Public ReadOnly Property Quantity As QBNum = Num("Quantity")
        Public ReadOnly Property UnitOfMeasure As QBStr = Str("UnitOfMeasure")
    End Class
    Public Class IItemGroupRetList : Inherits QBList(Of IItemGroupRet)
    End Class
    Public Class IORItemRet : Inherits QBNode
        Public ReadOnly Property ItemServiceRet As IItemServiceRet = Nd(Of IItemServiceRet)("ItemServiceRet")
        Public ReadOnly Property ItemNonInventoryRet As IItemNonInventoryRet = Nd(Of IItemNonInventoryRet)("ItemNonInventoryRet")
        Public ReadOnly Property ItemInventoryRet As IItemInventoryRet = Nd(Of IItemInventoryRet)("ItemInventoryRet")
        Public ReadOnly Property ItemSalesTaxRet As IItemSalesTaxRet = Nd(Of IItemSalesTaxRet)("ItemSalesTaxRet")
        Public ReadOnly Property ItemOtherChargeRet As IItemOtherChargeRet = Nd(Of IItemOtherChargeRet)("ItemOtherChargeRet")
    End Class
    Public Class IORItemRetList : Inherits QBList(Of IORItemRet)
    End Class

    Public Class IInventorySiteRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property IsActive As QBBool = Bool("IsActive")
        Public ReadOnly Property ParentSiteRef As IQBBaseRef = Nd(Of IQBBaseRef)("ParentSiteRef")
        Public ReadOnly Property IsDefaultSite As QBBool = Bool("IsDefaultSite")
        Public ReadOnly Property SiteDesc As QBStr = Str("SiteDesc")
        Public ReadOnly Property Contact As QBStr = Str("Contact")
        Public ReadOnly Property Phone As QBStr = Str("Phone")
        Public ReadOnly Property Fax As QBStr = Str("Fax")
        Public ReadOnly Property Email As QBStr = Str("Email")
        Public ReadOnly Property SiteAddress As IAddress = Nd(Of IAddress)("SiteAddress")
        Public ReadOnly Property SiteAddressBlock As IAddress = Nd(Of IAddress)("SiteAddressBlock")
    End Class
    Public Class IInventorySiteRetList : Inherits QBList(Of IInventorySiteRet)
    End Class
    Public Class IItemSitesRet : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property ORItemAssemblyORInventory As IORItemAssemblyORInventory = Nd(Of IORItemAssemblyORInventory)("ORItemAssemblyORInventory")
        Public ReadOnly Property InventorySiteRef As IQBBaseRef = Nd(Of IQBBaseRef)("InventorySiteRef")
        Public ReadOnly Property InventorySiteLocationRef As IQBBaseRef = Nd(Of IQBBaseRef)("InventorySiteLocationRef")
        Public ReadOnly Property ReorderLevel As QBNum = Num("ReorderLevel")
        Public ReadOnly Property QuantityOnHand As QBNum = Num("QuantityOnHand")
        Public ReadOnly Property QuantityOnPurchaseOrders As QBNum = Num("QuantityOnPurchaseOrders")
        Public ReadOnly Property QuantityOnSalesOrders As QBNum = Num("QuantityOnSalesOrders")
        Public ReadOnly Property QuantityToBeBuiltByPendingBuildTxns As QBNum = Num("QuantityToBeBuiltByPendingBuildTxns")
        Public ReadOnly Property QuantityRequiredByPendingBuildTxns As QBNum = Num("QuantityRequiredByPendingBuildTxns")
        Public ReadOnly Property QuantityOnPendingTransfers As QBNum = Num("QuantityOnPendingTransfers")
        Public ReadOnly Property AssemblyBuildPoint As QBNum = Num("AssemblyBuildPoint")
    End Class
    Public Class IORItemAssemblyORInventory : Inherits QBNode
        Public ReadOnly Property ItemInventoryAssemblyRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemInventoryAssemblyRef")
        Public ReadOnly Property ItemInventoryRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemInventoryRef")
    End Class
    Public Class IItemSitesRetList : Inherits QBList(Of IItemSitesRet)
    End Class

    ' Sales and purchase documents (stored as they are answered).
    Public Class ITxnDocRet : Inherits QBNode
        Public ReadOnly Property TxnID As QBStr = Str("TxnID")
        Public ReadOnly Property TimeCreated As QBDate = Dat("TimeCreated")
        Public ReadOnly Property TimeModified As QBDate = Dat("TimeModified")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property TxnNumber As QBInt = Int("TxnNumber")
        Public ReadOnly Property TxnDate As QBDate = Dat("TxnDate")
        Public ReadOnly Property RefNumber As QBStr = Str("RefNumber")
        Public ReadOnly Property ClassRef As IQBBaseRef = Nd(Of IQBBaseRef)("ClassRef")
        Public ReadOnly Property ShipAddress As IAddress = Nd(Of IAddress)("ShipAddress")
        Public ReadOnly Property TermsRef As IQBBaseRef = Nd(Of IQBBaseRef)("TermsRef")
        Public ReadOnly Property ShipMethodRef As IQBBaseRef = Nd(Of IQBBaseRef)("ShipMethodRef")
        Public ReadOnly Property FOB As QBStr = Str("FOB")
        Public ReadOnly Property TotalAmount As QBNum = Num("TotalAmount")
        Public ReadOnly Property CurrencyRef As IQBBaseRef = Nd(Of IQBBaseRef)("CurrencyRef")
        Public ReadOnly Property IsToBePrinted As QBBool = Bool("IsToBePrinted")
        Public ReadOnly Property IsToBeEmailed As QBBool = Bool("IsToBeEmailed")
    End Class
    Public Class ISalesDocRet : Inherits ITxnDocRet
        Public ReadOnly Property CustomerRef As IQBBaseRef = Nd(Of IQBBaseRef)("CustomerRef")
        Public ReadOnly Property SalesRepRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesRepRef")
        Public ReadOnly Property BillAddress As IAddress = Nd(Of IAddress)("BillAddress")
        Public ReadOnly Property PONumber As QBStr = Str("PONumber")
        Public ReadOnly Property ShipDate As QBDate = Dat("ShipDate")
        Public ReadOnly Property Subtotal As QBNum = Num("Subtotal")
        Public ReadOnly Property SalesTaxPercentage As QBNum = Num("SalesTaxPercentage")
        Public ReadOnly Property SalesTaxTotal As QBNum = Num("SalesTaxTotal")
    End Class
    Public Class IInvoiceRet : Inherits ISalesDocRet
        Public ReadOnly Property ARAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("ARAccountRef")
        Public ReadOnly Property AppliedAmount As QBNum = Num("AppliedAmount")
        Public ReadOnly Property BalanceRemaining As QBNum = Num("BalanceRemaining")
        Public ReadOnly Property IsPaid As QBBool = Bool("IsPaid")
        Public ReadOnly Property ORInvoiceLineRetList As IORInvoiceLineRetList = Ls(Of IORInvoiceLineRetList)("ORInvoiceLineRetList")
    End Class
    Public Class IInvoiceRetList : Inherits QBList(Of IInvoiceRet)
    End Class
    Public Class IORInvoiceLineRet : Inherits QBNode
        Public ReadOnly Property InvoiceLineRet As IInvoiceLineRet = Nd(Of IInvoiceLineRet)("InvoiceLineRet")
    End Class
    Public Class IORInvoiceLineRetList : Inherits QBList(Of IORInvoiceLineRet)
    End Class
    Public Class IInvoiceLineRet : Inherits QBNode
        Public ReadOnly Property TxnLineID As QBStr = Str("TxnLineID")
        Public ReadOnly Property ItemRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemRef")
        Public ReadOnly Property Desc As QBStr = Str("Desc")
        Public ReadOnly Property Quantity As QBNum = Num("Quantity")
        Public ReadOnly Property UnitOfMeasure As QBStr = Str("UnitOfMeasure")
        Public ReadOnly Property ORRate As IORRate = Nd(Of IORRate)("ORRate")
        Public ReadOnly Property ClassRef As IQBBaseRef = Nd(Of IQBBaseRef)("ClassRef")
        Public ReadOnly Property Amount As QBNum = Num("Amount")
        Public ReadOnly Property SalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("SalesTaxCodeRef")
    End Class
    Public Class IORRate : Inherits QBNode
        Public ReadOnly Property Rate As QBNum = Num("Rate")
        Public ReadOnly Property RatePercent As QBNum = Num("RatePercent")
    End Class
    Public Class ICreditMemoRet : Inherits ISalesDocRet
        Public ReadOnly Property CreditRemaining As QBNum = Num("CreditRemaining")
        Public ReadOnly Property IsPending As QBBool = Bool("IsPending")
        Public ReadOnly Property ORCreditMemoLineRetList As IORCreditMemoLineRetList = Ls(Of IORCreditMemoLineRetList)("ORCreditMemoLineRetList")
    End Class
    Public Class ICreditMemoRetList : Inherits QBList(Of ICreditMemoRet)
    End Class
    Public Class IORCreditMemoLineRet : Inherits QBNode
        ''' <summary>
        ''' Credit-memo lines are typed as IInvoiceLineRet here. QBFC gives them their own
        ''' ICreditMemoLineRet interface, so code reading this member sees the invoice-line members
        ''' declared above.
        ''' </summary>
        Public ReadOnly Property CreditMemoLineRet As IInvoiceLineRet = Nd(Of IInvoiceLineRet)("CreditMemoLineRet")
    End Class
    Public Class IORCreditMemoLineRetList : Inherits QBList(Of IORCreditMemoLineRet)
    End Class
    Public Class ISalesOrderRet : Inherits ISalesDocRet
        Public ReadOnly Property TemplateRef As IQBBaseRef = Nd(Of IQBBaseRef)("TemplateRef")
        Public ReadOnly Property ShipAddressBlock As IAddress = Nd(Of IAddress)("ShipAddressBlock")
        Public ReadOnly Property BillAddressBlock As IAddress = Nd(Of IAddress)("BillAddressBlock")
        Public ReadOnly Property ItemSalesTaxRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemSalesTaxRef")
        Public ReadOnly Property ExchangeRate As QBNum = Num("ExchangeRate")
        Public ReadOnly Property TotalAmountInHomeCurrency As QBNum = Num("TotalAmountInHomeCurrency")
        Public ReadOnly Property IsManuallyClosed As QBBool = Bool("IsManuallyClosed")
        Public ReadOnly Property IsFullyInvoiced As QBBool = Bool("IsFullyInvoiced")
        Public ReadOnly Property Memo As QBStr = Str("Memo")
        Public ReadOnly Property CustomerMsgRef As IQBBaseRef = Nd(Of IQBBaseRef)("CustomerMsgRef")
        Public ReadOnly Property CustomerSalesTaxCodeRef As IQBBaseRef = Nd(Of IQBBaseRef)("CustomerSalesTaxCodeRef")
        Public ReadOnly Property Other As QBStr = Str("Other")
        Public ReadOnly Property ExternalGUID As QBStr = Str("ExternalGUID")
        Public ReadOnly Property ORSalesOrderLineRetList As QBList(Of IORSalesOrderLineRet) = Ls(Of QBList(Of IORSalesOrderLineRet))("ORSalesOrderLineRetList")
    End Class
    Public Class ISalesOrderRetList : Inherits QBList(Of ISalesOrderRet)
    End Class
    Public Class IORSalesOrderLineRet : Inherits QBNode
        Public ReadOnly Property SalesOrderLineRet As ISalesOrderLineRet = Nd(Of ISalesOrderLineRet)("SalesOrderLineRet")
        ''' <summary>
        ''' The line group is typed as a single sales-order line here. In QBFC,
        ''' ISalesOrderLineGroupRet is a separate interface with its own list of the group's member
        ''' lines, and this type cannot expose that list.
        ''' </summary>
        Public ReadOnly Property SalesOrderLineGroupRet As ISalesOrderLineRet = Nd(Of ISalesOrderLineRet)("SalesOrderLineGroupRet")
    End Class
    ' A sales-order line or line group.
    Public Class ISalesOrderLineRet : Inherits QBNode
        Public ReadOnly Property TxnLineID As QBStr = Str("TxnLineID")
        Public ReadOnly Property ItemRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemRef")
        Public ReadOnly Property ItemGroupRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemGroupRef")
        Public ReadOnly Property Desc As QBStr = Str("Desc")
        Public ReadOnly Property Quantity As QBNum = Num("Quantity")
        Public ReadOnly Property ORRate As IORRate = Nd(Of IORRate)("ORRate")
        Public ReadOnly Property Amount As QBNum = Num("Amount")
        Public ReadOnly Property TotalAmount As QBNum = Num("TotalAmount")
        Public ReadOnly Property InventorySiteLocationRef As IQBBaseRef = Nd(Of IQBBaseRef)("InventorySiteLocationRef")
        Public ReadOnly Property Invoiced As QBNum = Num("Invoiced")
        Public ReadOnly Property IsManuallyClosed As QBBool = Bool("IsManuallyClosed")
    End Class
    Public Class IPurchaseOrderRet : Inherits ITxnDocRet
        Public ReadOnly Property VendorRef As IQBBaseRef = Nd(Of IQBBaseRef)("VendorRef")
        Public ReadOnly Property TemplateRef As IQBBaseRef = Nd(Of IQBBaseRef)("TemplateRef")
        Public ReadOnly Property ShipToEntityRef As IQBBaseRef = Nd(Of IQBBaseRef)("ShipToEntityRef")
        Public ReadOnly Property ShipAddressBlock As IAddress = Nd(Of IAddress)("ShipAddressBlock")
        Public ReadOnly Property VendorAddress As IAddress = Nd(Of IAddress)("VendorAddress")
        Public ReadOnly Property VendorAddressBlock As IAddress = Nd(Of IAddress)("VendorAddressBlock")
        Public ReadOnly Property ExpectedDate As QBDate = Dat("ExpectedDate")
        Public ReadOnly Property ExchangeRate As QBNum = Num("ExchangeRate")
        Public ReadOnly Property TotalAmountInHomeCurrency As QBNum = Num("TotalAmountInHomeCurrency")
        Public ReadOnly Property IsManuallyClosed As QBBool = Bool("IsManuallyClosed")
        Public ReadOnly Property IsFullyReceived As QBBool = Bool("IsFullyReceived")
        Public ReadOnly Property Memo As QBStr = Str("Memo")
        Public ReadOnly Property VendorMsg As QBStr = Str("VendorMsg")
        Public ReadOnly Property Other1 As QBStr = Str("Other1")
        Public ReadOnly Property Other2 As QBStr = Str("Other2")
        Public ReadOnly Property ExternalGUID As QBStr = Str("ExternalGUID")
        Public ReadOnly Property InventorySiteRef As IQBBaseRef = Nd(Of IQBBaseRef)("InventorySiteRef")
        Public ReadOnly Property ORPurchaseOrderLineRetList As QBList(Of IORPurchaseOrderLineRet) = Ls(Of QBList(Of IORPurchaseOrderLineRet))("ORPurchaseOrderLineRetList")
    End Class
    Public Class IPurchaseOrderRetList : Inherits QBList(Of IPurchaseOrderRet)
    End Class
    Public Class IORPurchaseOrderLineRet : Inherits QBNode
        Public ReadOnly Property PurchaseOrderLineRet As IPurchaseOrderLineRet = Nd(Of IPurchaseOrderLineRet)("PurchaseOrderLineRet")
        ''' <summary>
        ''' The line group is typed as a single purchase-order line here. In QBFC,
        ''' IPurchaseOrderLineGroupRet is a separate interface with its own list of the group's
        ''' member lines, and this type cannot expose that list.
        ''' </summary>
        Public ReadOnly Property PurchaseOrderLineGroupRet As IPurchaseOrderLineRet = Nd(Of IPurchaseOrderLineRet)("PurchaseOrderLineGroupRet")
    End Class
    ' A purchase-order line or line group.
    Public Class IPurchaseOrderLineRet : Inherits QBNode
        Public ReadOnly Property TxnLineID As QBStr = Str("TxnLineID")
        Public ReadOnly Property ItemRef As IQBBaseRef = Nd(Of IQBBaseRef)("ItemRef")
        Public ReadOnly Property ManufacturerPartNumber As QBStr = Str("ManufacturerPartNumber")
        Public ReadOnly Property Desc As QBStr = Str("Desc")
        Public ReadOnly Property Quantity As QBNum = Num("Quantity")
        Public ReadOnly Property UnitOfMeasure As QBStr = Str("UnitOfMeasure")
        Public ReadOnly Property OverrideUOMSetRef As IQBBaseRef = Nd(Of IQBBaseRef)("OverrideUOMSetRef")
        Public ReadOnly Property Rate As QBNum = Num("Rate")
        Public ReadOnly Property ClassRef As IQBBaseRef = Nd(Of IQBBaseRef)("ClassRef")
        Public ReadOnly Property Amount As QBNum = Num("Amount")
        Public ReadOnly Property InventorySiteLocationRef As IQBBaseRef = Nd(Of IQBBaseRef)("InventorySiteLocationRef")
        Public ReadOnly Property CustomerRef As IQBBaseRef = Nd(Of IQBBaseRef)("CustomerRef")
        Public ReadOnly Property ServiceDate As QBDate = Dat("ServiceDate")
        Public ReadOnly Property ReceivedQuantity As QBNum = Num("ReceivedQuantity")
        Public ReadOnly Property UnbilledQuantity As QBNum = Num("UnbilledQuantity")
        Public ReadOnly Property IsBilled As QBBool = Bool("IsBilled")
        Public ReadOnly Property IsManuallyClosed As QBBool = Bool("IsManuallyClosed")
        Public ReadOnly Property Other1 As QBStr = Str("Other1")
        Public ReadOnly Property Other2 As QBStr = Str("Other2")
    End Class
    ''' <summary>
    ''' The body is empty in this stub. QBFC's IReceivePaymentRet carries the payment's TxnID,
    ''' CustomerRef, TotalAmount and the list of transactions it was applied to.
    ''' </summary>
    Public Class IReceivePaymentRet : Inherits QBNode
    End Class

End Namespace
