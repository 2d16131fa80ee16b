' Stand-in for QuickBooks Desktop's SDK (QBFC13Lib), written from the program's calls: the
' request objects and their filters, with only the members the program sets. Each member is an
' element of the request, so ToXMLString shows exactly what was set.

Namespace QBFC13Lib

    Public Class IAccountQuery : Inherits QBNode
        ''' <summary>
        ''' This writes an ORAccountListQuery element around AccountListFilter in ToXMLString. In
        ''' real qbXML the filter sits directly in AccountQueryRq, because an OR choice has no
        ''' element there.
        ''' </summary>
        Public ReadOnly Property ORAccountListQuery As IORAccountListQuery = Nd(Of IORAccountListQuery)("ORAccountListQuery")
    End Class
    Public Class IORAccountListQuery : Inherits QBNode
        Public ReadOnly Property AccountListFilter As IListFilter = Nd(Of IListFilter)("AccountListFilter")
    End Class

    ' The list filters of the list queries (AccountListFilter, ListFilter, CustomerListFilter ...).
    Public Class IListFilter : Inherits QBNode
        Public ReadOnly Property ActiveStatus As QBValue(Of ENActiveStatus) = Enm(Of ENActiveStatus)("ActiveStatus")
        Public ReadOnly Property FromModifiedDate As QBDate = Dat("FromModifiedDate")
        Public ReadOnly Property MaxReturned As QBInt = Int("MaxReturned")
        Public ReadOnly Property ORNameFilter As IORNameFilter = Nd(Of IORNameFilter)("ORNameFilter")
    End Class
    Public Class IORNameFilter : Inherits QBNode
        Public ReadOnly Property NameFilter As INameFilter = Nd(Of INameFilter)("NameFilter")
    End Class
    Public Class INameFilter : Inherits QBNode
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property MatchCriterion As QBValue(Of ENMatchCriterion) = Enm(Of ENMatchCriterion)("MatchCriterion")
    End Class

    Public Class ICompanyQuery : Inherits QBNode
        Public ReadOnly Property OwnerIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("OwnerIDList")
    End Class
    Public Class IPreferencesQuery : Inherits QBNode
    End Class
    Public Class IHostQuery : Inherits QBNode
        Public ReadOnly Property IncludeListMetaData As IIncludeListMetaData = Nd(Of IIncludeListMetaData)("IncludeListMetaData")
    End Class
    Public Class IIncludeListMetaData : Inherits QBNode
        Public ReadOnly Property IncludeMaxCapacity As QBBool = Bool("IncludeMaxCapacity")
    End Class

    Public Class IDataExtDefQuery : Inherits QBNode
        Public ReadOnly Property ORDataExtDefQuery As IORDataExtDefQuery = Nd(Of IORDataExtDefQuery)("ORDataExtDefQuery")
    End Class
    Public Class IORDataExtDefQuery : Inherits QBNode
        Public ReadOnly Property OwnerIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("OwnerIDList")
    End Class
    Public Class IDataExtDefAdd : Inherits QBNode
        Public ReadOnly Property OwnerID As QBStr = Str("OwnerID")
        Public ReadOnly Property AssignToObjectList As IENAssignToObjectList = Ls(Of IENAssignToObjectList)("AssignToObjectList")
        Public ReadOnly Property DataExtName As QBStr = Str("DataExtName")
        Public ReadOnly Property DataExtType As QBValue(Of ENDataExtType) = Enm(Of ENDataExtType)("DataExtType")
    End Class
    Public Class IDataExtAdd : Inherits QBNode
        Public ReadOnly Property OwnerID As QBStr = Str("OwnerID")
        Public ReadOnly Property DataExtName As QBStr = Str("DataExtName")
        ''' <summary>
        ''' This adds an ORListTxnWithMacro element of its own around ListDataExt or
        ''' OtherDataExtType, which real qbXML does not have.
        ''' </summary>
        Public ReadOnly Property ORListTxnWithMacro As IORListTxn = Nd(Of IORListTxn)("ORListTxnWithMacro")
        Public ReadOnly Property DataExtValue As QBStr = Str("DataExtValue")
    End Class
    Public Class IDataExtMod : Inherits QBNode
        Public ReadOnly Property OwnerID As QBStr = Str("OwnerID")
        Public ReadOnly Property DataExtName As QBStr = Str("DataExtName")
        Public ReadOnly Property ORListTxn As IORListTxn = Nd(Of IORListTxn)("ORListTxn")
        Public ReadOnly Property DataExtValue As QBStr = Str("DataExtValue")
    End Class
    Public Class IORListTxn : Inherits QBNode
        Public ReadOnly Property ListDataExt As IListDataExt = Nd(Of IListDataExt)("ListDataExt")
        Public ReadOnly Property OtherDataExtType As QBValue(Of ENOtherDataExtType) = Enm(Of ENOtherDataExtType)("OtherDataExtType")
    End Class
    Public Class IListDataExt : Inherits QBNode
        Public ReadOnly Property ListDataExtType As QBValue(Of ENListDataExtType) = Enm(Of ENListDataExtType)("ListDataExtType")
        Public ReadOnly Property ListObjRef As IQBBaseRef = Nd(Of IQBBaseRef)("ListObjRef")
    End Class

    Public Class ICustomSummaryReportQuery : Inherits QBNode
        Public ReadOnly Property CustomSummaryReportType As QBValue(Of ENCustomSummaryReportType) = Enm(Of ENCustomSummaryReportType)("CustomSummaryReportType")
        Public ReadOnly Property SummarizeRowsBy As QBValue(Of ENSummarizeRowsBy) = Enm(Of ENSummarizeRowsBy)("SummarizeRowsBy")
        Public ReadOnly Property ORReportPeriod As IORReportPeriod = Nd(Of IORReportPeriod)("ORReportPeriod")
        Public ReadOnly Property SummarizeColumnsBy As QBValue(Of ENSummarizeColumnsBy) = Enm(Of ENSummarizeColumnsBy)("SummarizeColumnsBy")
        Public ReadOnly Property ReturnRows As QBValue(Of ENReturnRows) = Enm(Of ENReturnRows)("ReturnRows")
    End Class
    Public Class IGeneralSummaryReportQuery : Inherits QBNode
        Public ReadOnly Property GeneralSummaryReportType As QBValue(Of ENGeneralSummaryReportType) = Enm(Of ENGeneralSummaryReportType)("GeneralSummaryReportType")
        Public ReadOnly Property ORReportPeriod As IORReportPeriod = Nd(Of IORReportPeriod)("ORReportPeriod")
        Public ReadOnly Property ReportBasis As QBValue(Of ENReportBasis) = Enm(Of ENReportBasis)("ReportBasis")
        Public ReadOnly Property ReturnRows As QBValue(Of ENReturnRows) = Enm(Of ENReturnRows)("ReturnRows")
    End Class
    Public Class IGeneralDetailReportQuery : Inherits QBNode
        Public ReadOnly Property DisplayReport As QBBool = Bool("DisplayReport")
        Public ReadOnly Property GeneralDetailReportType As QBValue(Of ENGeneralDetailReportType) = Enm(Of ENGeneralDetailReportType)("GeneralDetailReportType")
        Public ReadOnly Property ReportDetailLevelFilter As QBValue(Of ENReportDetailLevelFilter) = Enm(Of ENReportDetailLevelFilter)("ReportDetailLevelFilter")
        Public ReadOnly Property ORReportPeriod As IORReportPeriod = Nd(Of IORReportPeriod)("ORReportPeriod")
        Public ReadOnly Property ReportTxnTypeFilter As IReportTxnTypeFilter = Nd(Of IReportTxnTypeFilter)("ReportTxnTypeFilter")
        Public ReadOnly Property IncludeColumnList As QBValueList(Of ENIncludeColumn) = Ls(Of QBValueList(Of ENIncludeColumn))("IncludeColumnList")
        Public ReadOnly Property IncludeAccounts As QBValue(Of ENIncludeAccounts) = Enm(Of ENIncludeAccounts)("IncludeAccounts")
        Public ReadOnly Property ReportOpenBalanceAsOf As QBValue(Of ENReportOpenBalanceAsOf) = Enm(Of ENReportOpenBalanceAsOf)("ReportOpenBalanceAsOf")
    End Class
    Public Class IPayrollDetailReportQuery : Inherits QBNode
        Public ReadOnly Property PayrollDetailReportType As QBValue(Of ENPayrollDetailReportType) = Enm(Of ENPayrollDetailReportType)("PayrollDetailReportType")
        Public ReadOnly Property ReportDetailLevelFilter As QBValue(Of ENReportDetailLevelFilter) = Enm(Of ENReportDetailLevelFilter)("ReportDetailLevelFilter")
        Public ReadOnly Property ORReportPeriod As IORReportPeriod = Nd(Of IORReportPeriod)("ORReportPeriod")
        Public ReadOnly Property IncludeColumnList As QBValueList(Of ENIncludeColumn) = Ls(Of QBValueList(Of ENIncludeColumn))("IncludeColumnList")
    End Class
    Public Class IORReportPeriod : Inherits QBNode
        Public ReadOnly Property ReportDateMacro As QBValue(Of ENReportDateMacro) = Enm(Of ENReportDateMacro)("ReportDateMacro")
        Public ReadOnly Property ReportPeriod As IReportPeriod = Nd(Of IReportPeriod)("ReportPeriod")
    End Class
    Public Class IReportPeriod : Inherits QBNode
        Public ReadOnly Property FromReportDate As QBDate = Dat("FromReportDate")
        Public ReadOnly Property ToReportDate As QBDate = Dat("ToReportDate")
    End Class
    Public Class IReportTxnTypeFilter : Inherits QBNode
        Public ReadOnly Property TxnTypeFilterList As QBValueList(Of ENTxnTypeFilter) = Ls(Of QBValueList(Of ENTxnTypeFilter))("TxnTypeFilterList")
    End Class

    ''' <summary>
    ''' Its members are written straight into JournalEntryAddRq. Real qbXML puts an add's fields in
    ''' a JournalEntryAdd element inside the request; the other adds and mods here, such as
    ''' CustomerAdd, ReceivePaymentAdd, DataExtMod and SalesOrderMod, are written flat in the same
    ''' way.
    ''' </summary>
    Public Class IJournalEntryAdd : Inherits QBNode
        Public ReadOnly Property TxnDate As QBDate = Dat("TxnDate")
        Public ReadOnly Property RefNumber As QBStr = Str("RefNumber")
        Public ReadOnly Property IsAdjustment As QBBool = Bool("IsAdjustment")
        ''' <summary>
        ''' Appended lines are written as ORJournalLine elements directly under the request. Real
        ''' qbXML writes each line as a JournalDebitLine or a JournalCreditLine instead.
        ''' </summary>
        Public ReadOnly Property ORJournalLineList As QBList(Of IORJournalLine) = Ls(Of QBList(Of IORJournalLine))("ORJournalLineList")
    End Class

    Public Class ITransactionQuery : Inherits QBNode
        Public ReadOnly Property ORTransactionQuery As IORTransactionQuery = Nd(Of IORTransactionQuery)("ORTransactionQuery")
    End Class
    Public Class IORTransactionQuery : Inherits QBNode
        Public ReadOnly Property TransactionFilter As ITransactionFilter = Nd(Of ITransactionFilter)("TransactionFilter")
    End Class
    Public Class ITransactionFilter : Inherits QBNode
        Public ReadOnly Property TransactionDateRangeFilter As ITransactionDateRangeFilter = Nd(Of ITransactionDateRangeFilter)("TransactionDateRangeFilter")
        Public ReadOnly Property TransactionDetailLevelFilter As QBValue(Of ENTransactionDetailLevelFilter) = Enm(Of ENTransactionDetailLevelFilter)("TransactionDetailLevelFilter")
    End Class
    Public Class ITransactionDateRangeFilter : Inherits QBNode
        Public ReadOnly Property ORTransactionDateRangeFilter As IORTransactionDateRangeFilter = Nd(Of IORTransactionDateRangeFilter)("ORTransactionDateRangeFilter")
    End Class
    Public Class IORTransactionDateRangeFilter : Inherits QBNode
        Public ReadOnly Property TxnDateRange As ITxnDateRange = Nd(Of ITxnDateRange)("TxnDateRange")
    End Class
    Public Class ITxnDateRange : Inherits QBNode
        Public ReadOnly Property FromTxnDate As QBDate = Dat("FromTxnDate")
        Public ReadOnly Property ToTxnDate As QBDate = Dat("ToTxnDate")
    End Class

    ' List queries that page with iterator / iteratorID / MaxReturned.
    Public Class IIteratedQuery : Inherits QBNode
        Public ReadOnly Property iterator As QBValue(Of ENiterator) = Enm(Of ENiterator)("iterator")
        Public ReadOnly Property iteratorID As QBStr = Str("iteratorID")
    End Class
    Public Class ICustomerQuery : Inherits IIteratedQuery
        Public ReadOnly Property OwnerIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("OwnerIDList")
        Public ReadOnly Property ORCustomerListQuery As IORCustomerListQuery = Nd(Of IORCustomerListQuery)("ORCustomerListQuery")
    End Class
    Public Class IORCustomerListQuery : Inherits QBNode
        Public ReadOnly Property CustomerListFilter As IListFilter = Nd(Of IListFilter)("CustomerListFilter")
        Public ReadOnly Property ListIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("ListIDList")
    End Class
    Public Class IVendorQuery : Inherits IIteratedQuery
        Public ReadOnly Property OwnerIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("OwnerIDList")
        Public ReadOnly Property ORVendorListQuery As IORVendorListQuery = Nd(Of IORVendorListQuery)("ORVendorListQuery")
    End Class
    Public Class IORVendorListQuery : Inherits QBNode
        Public ReadOnly Property VendorListFilter As IListFilter = Nd(Of IListFilter)("VendorListFilter")
        Public ReadOnly Property ListIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("ListIDList")
    End Class
    Public Class IEmployeeQuery : Inherits QBNode
        Public ReadOnly Property OwnerIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("OwnerIDList")
        Public ReadOnly Property ORListQuery As IORListQuery = Nd(Of IORListQuery)("ORListQuery")
    End Class
    Public Class IORListQuery : Inherits QBNode
        Public ReadOnly Property ListFilter As IListFilter = Nd(Of IListFilter)("ListFilter")
    End Class
    Public Class ISalesRepQuery : Inherits QBNode
        Public ReadOnly Property ORListQuery As IORListQuery = Nd(Of IORListQuery)("ORListQuery")
    End Class
    Public Class IPayrollItemNonWageQuery : Inherits QBNode
    End Class
    Public Class IItemQuery : Inherits IIteratedQuery
        Public ReadOnly Property ORListQuery As IORListQuery = Nd(Of IORListQuery)("ORListQuery")
    End Class
    Public Class IItemGroupQuery : Inherits IIteratedQuery
        Public ReadOnly Property ORListQuery As IORListQuery = Nd(Of IORListQuery)("ORListQuery")
    End Class
    Public Class IItemSitesQuery : Inherits IIteratedQuery
        Public ReadOnly Property MaxReturned As QBInt = Int("MaxReturned")
    End Class
    Public Class IItemInventoryAssemblyQuery : Inherits IIteratedQuery
        Public ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass = Nd(Of IORListQueryWithOwnerIDAndClass)("ORListQueryWithOwnerIDAndClass")
    End Class
    Public Class IItemNonInventoryQuery : Inherits QBNode
        Public ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass = Nd(Of IORListQueryWithOwnerIDAndClass)("ORListQueryWithOwnerIDAndClass")
    End Class
    Public Class IORListQueryWithOwnerIDAndClass : Inherits QBNode
        Public ReadOnly Property ListWithClassFilter As IListFilter = Nd(Of IListFilter)("ListWithClassFilter")
    End Class
    Public Class IInventorySiteQuery : Inherits QBNode
        Public ReadOnly Property ORInventorySiteQuery As IORInventorySiteQuery = Nd(Of IORInventorySiteQuery)("ORInventorySiteQuery")
    End Class
    Public Class IORInventorySiteQuery : Inherits QBNode
        Public ReadOnly Property InventorySiteFilter As IListFilter = Nd(Of IListFilter)("InventorySiteFilter")
    End Class
    Public Class IListDeletedQuery : Inherits QBNode
        Public ReadOnly Property ListDelTypeList As QBValueList(Of ENListDelType) = Ls(Of QBValueList(Of ENListDelType))("ListDelTypeList")
    End Class

    Public Class IInvoiceQuery : Inherits IIteratedQuery
        Public ReadOnly Property IncludeLineItems As QBBool = Bool("IncludeLineItems")
        Public ReadOnly Property ORInvoiceQuery As IORInvoiceQuery = Nd(Of IORInvoiceQuery)("ORInvoiceQuery")
    End Class
    Public Class IORInvoiceQuery : Inherits QBNode
        Public ReadOnly Property InvoiceFilter As IInvoiceFilter = Nd(Of IInvoiceFilter)("InvoiceFilter")
        Public ReadOnly Property RefNumberList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("RefNumberList")
    End Class
    Public Class IInvoiceFilter : Inherits QBNode
        Public ReadOnly Property MaxReturned As QBInt = Int("MaxReturned")
        Public ReadOnly Property PaidStatus As QBValue(Of ENPaidStatus) = Enm(Of ENPaidStatus)("PaidStatus")
        Public ReadOnly Property ORDateRangeFilter As IORDateRangeFilter = Nd(Of IORDateRangeFilter)("ORDateRangeFilter")
        Public ReadOnly Property AccountFilter As IRefFilter = Nd(Of IRefFilter)("AccountFilter")
        Public ReadOnly Property EntityFilter As IRefFilter = Nd(Of IRefFilter)("EntityFilter")
    End Class
    ' AccountFilter.ORAccountFilter / EntityFilter.OREntityFilter, each with a ListIDList.
    Public Class IRefFilter : Inherits QBNode
        Public ReadOnly Property ORAccountFilter As IORRefFilter = Nd(Of IORRefFilter)("ORAccountFilter")
        Public ReadOnly Property OREntityFilter As IORRefFilter = Nd(Of IORRefFilter)("OREntityFilter")
    End Class
    Public Class IORRefFilter : Inherits QBNode
        Public ReadOnly Property ListIDList As QBValueList(Of String) = Ls(Of QBValueList(Of String))("ListIDList")
    End Class
    Public Class IORDateRangeFilter : Inherits QBNode
        ''' <summary>
        ''' This reuses the general list filter, so it offers ActiveStatus, MaxReturned and
        ''' ORNameFilter but no ToModifiedDate. The real ModifiedDateRangeFilter holds
        ''' FromModifiedDate and ToModifiedDate.
        ''' </summary>
        Public ReadOnly Property ModifiedDateRangeFilter As IListFilter = Nd(Of IListFilter)("ModifiedDateRangeFilter")
    End Class
    Public Class ITxnFilter : Inherits QBNode
        Public ReadOnly Property ORDateRangeFilter As IORDateRangeFilter = Nd(Of IORDateRangeFilter)("ORDateRangeFilter")
    End Class
    Public Class IORTxnQuery : Inherits QBNode
        Public ReadOnly Property TxnFilter As ITxnFilter = Nd(Of ITxnFilter)("TxnFilter")
    End Class
    Public Class ICreditMemoQuery : Inherits QBNode
        Public ReadOnly Property IncludeLineItems As QBBool = Bool("IncludeLineItems")
        Public ReadOnly Property ORTxnQuery As IORTxnQuery = Nd(Of IORTxnQuery)("ORTxnQuery")
    End Class
    Public Class IPurchaseOrderQuery : Inherits QBNode
        Public ReadOnly Property IncludeLineItems As QBBool = Bool("IncludeLineItems")
        Public ReadOnly Property ORTxnQuery As IORTxnQuery = Nd(Of IORTxnQuery)("ORTxnQuery")
    End Class
    Public Class ISalesOrderQuery : Inherits QBNode
        Public ReadOnly Property IncludeLineItems As QBBool = Bool("IncludeLineItems")
        Public ReadOnly Property IncludeLinkedTxns As QBBool = Bool("IncludeLinkedTxns")
        Public ReadOnly Property ORTxnNoAccountQuery As IORTxnNoAccountQuery = Nd(Of IORTxnNoAccountQuery)("ORTxnNoAccountQuery")
    End Class
    Public Class IORTxnNoAccountQuery : Inherits QBNode
        Public ReadOnly Property TxnFilterNoAccount As ITxnFilter = Nd(Of ITxnFilter)("TxnFilterNoAccount")
    End Class

    ''' <summary>
    ''' Name and the addresses go straight into CustomerAddRq; real qbXML wraps them in a
    ''' CustomerAdd element.
    ''' </summary>
    Public Class ICustomerAdd : Inherits QBNode
        Public ReadOnly Property Name As QBStr = Str("Name")
        Public ReadOnly Property BillAddress As IAddress = Nd(Of IAddress)("BillAddress")
        Public ReadOnly Property ShipAddress As IAddress = Nd(Of IAddress)("ShipAddress")
    End Class
    Public Class IItemNonInventoryMod : Inherits QBNode
        Public ReadOnly Property ListID As QBStr = Str("ListID")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property BarCode As IBarCode = Nd(Of IBarCode)("BarCode")
        Public ReadOnly Property ORSalesPurchaseMod As IORSalesPurchaseMod = Nd(Of IORSalesPurchaseMod)("ORSalesPurchaseMod")
    End Class
    Public Class IBarCode : Inherits QBNode
        Public ReadOnly Property BarCodeValue As QBStr = Str("BarCodeValue")
        Public ReadOnly Property AssignEvenIfUsed As QBBool = Bool("AssignEvenIfUsed")
        Public ReadOnly Property AllowOverride As QBBool = Bool("AllowOverride")
    End Class
    Public Class IORSalesPurchaseMod : Inherits QBNode
        Public ReadOnly Property SalesAndPurchaseMod As ISalesAndPurchase = Nd(Of ISalesAndPurchase)("SalesAndPurchaseMod")
    End Class
    Public Class ISalesOrderMod : Inherits QBNode
        Public ReadOnly Property TxnID As QBStr = Str("TxnID")
        Public ReadOnly Property EditSequence As QBStr = Str("EditSequence")
        Public ReadOnly Property IsToBePrinted As QBBool = Bool("IsToBePrinted")
    End Class
    Public Class IReceivePaymentAdd : Inherits QBNode
        Public ReadOnly Property CustomerRef As IQBBaseRef = Nd(Of IQBBaseRef)("CustomerRef")
        Public ReadOnly Property TxnDate As QBDate = Dat("TxnDate")
        Public ReadOnly Property RefNumber As QBStr = Str("RefNumber")
        Public ReadOnly Property ARAccountRef As IQBBaseRef = Nd(Of IQBBaseRef)("ARAccountRef")
        ''' <summary>
        ''' This writes an ORApplyPayment element around the AppliedToTxnAdd items. In real qbXML
        ''' the AppliedToTxnAdd elements sit directly in the payment add, with no OR element.
        ''' </summary>
        Public ReadOnly Property ORApplyPayment As IORApplyPayment = Nd(Of IORApplyPayment)("ORApplyPayment")
    End Class
    Public Class IORApplyPayment : Inherits QBNode
        Public ReadOnly Property AppliedToTxnAddList As QBList(Of IAppliedToTxnAdd) = Ls(Of QBList(Of IAppliedToTxnAdd))("AppliedToTxnAddList")
    End Class
    Public Class IAppliedToTxnAdd : Inherits QBNode
        Public ReadOnly Property TxnID As QBStr = Str("TxnID")
        Public ReadOnly Property SetCreditList As QBList(Of ISetCredit) = Ls(Of QBList(Of ISetCredit))("SetCreditList")
    End Class
    Public Class ISetCredit : Inherits QBNode
        Public ReadOnly Property CreditTxnID As QBStr = Str("CreditTxnID")
        Public ReadOnly Property AppliedAmount As QBNum = Num("AppliedAmount")
    End Class

End Namespace
