' Stand-in for QuickBooks Desktop's SDK (QBFC13Lib), written from the program's calls: the
' enumerations with the members the program names, plus the values the company file and the
' answers carry (atNonPosting, rbCash, the answer types). In the company file and in ToXMLString
' a member is written without its lower-case prefix (atBank -> Bank).

Namespace QBFC13Lib

    Public Enum ENAccountType
        atAccountsPayable
        atAccountsReceivable
        atBank
        atCostOfGoodsSold
        atCreditCard
        atEquity
        atExpense
        atFixedAsset
        atIncome
        atLongTermLiability
        atNonPosting
        atOtherAsset
        atOtherCurrentAsset
        atOtherCurrentLiability
        atOtherExpense
        atOtherIncome
    End Enum

    ''' <summary>
    ''' This stub has only asAll and asInactiveOnly, while the SDK's ENActiveStatus also has
    ''' asActiveOnly for filtering to active records.
    ''' </summary>
    Public Enum ENActiveStatus
        asAll
        asInactiveOnly
    End Enum

    Public Enum ENAssignToObject
        atoCompany
        atoCustomer
        atoEmployee
        atoVendor
    End Enum

    Public Enum ENBillableStatus
        bsBillable
        bsNotBillable
        bsHasBeenBilled
    End Enum

    Public Enum ENCustomSummaryReportType
        csrtCustomSummary
    End Enum

    Public Enum ENDataExtType
        detAMTTYPE
        detDATETIMETYPE
        detINTTYPE
        detPERCENTTYPE
        detPRICETYPE
        detQUANTYPE
        detSTR1024TYPE
        detSTR255TYPE
    End Enum

    Public Enum ENGeneralDetailReportType
        gdrtTxnListByDate
    End Enum

    Public Enum ENGeneralSummaryReportType
        gsrtBalanceSheetStandard
    End Enum

    Public Enum ENIncludeAccounts
        iaAll
    End Enum

    Public Enum ENIncludeColumn
        icAccount
        icAmount
        icClass
        icClearedStatus
        icCredit
        icDate
        icDebit
        icItem
        icLastModifiedBy
        icMemo
        icModifiedTime
        icName
        icNameAccountNumber
        icPayrollItem
        icRefNumber
        icSourceName
        icSplitAccount
        icTxnID
        icTxnNumber
        icTxnType
    End Enum

    Public Enum ENiterator
        itStart
        itContinue
        itStop
    End Enum

    Public Enum ENListDataExtType
        ldetEmployee
    End Enum

    Public Enum ENListDelType
        ldtAccount
        ldtCustomer
        ldtEmployee
        ldtInventorySite
        ldtItemInventory
        ldtItemInventoryAssembly
        ldtItemNonInventory
        ldtItemService
        ldtSalesRep
        ldtVendor
    End Enum

    Public Enum ENMatchCriterion
        mcContains
        mcEndsWith
        mcStartsWith
    End Enum

    Public Enum ENOpenMode
        omDontCare
    End Enum

    Public Enum ENOtherDataExtType
        odetCompany
    End Enum

    Public Enum ENPaidStatus
        psNotPaidOnly
    End Enum

    Public Enum ENPayrollDetailReportType
        pdrtPayrollItemDetail
    End Enum

    Public Enum ENReportBasis
        ''' <summary>
        ''' This stub has only rbAccrual and rbCash, while the SDK's ENReportBasis also has rbNone.
        ''' </summary>
        rbAccrual
        rbCash
    End Enum

    Public Enum ENReportDateMacro
        rdmAll
    End Enum

    Public Enum ENReportDetailLevelFilter
        rdlfAll
    End Enum

    Public Enum ENReportOpenBalanceAsOf
        robaoToday
    End Enum

    ' The program tests some answer types by number (1037, 1102, 1110, 1127, 1377, 1483).
    Public Enum ENResponseType
        rtAccountQueryRs = 1001
        rtCompanyQueryRs = 1002
        rtCustomSummaryReportQueryRs = 1003
        rtCustomerAddRs = 1004
        rtCustomerQueryRs = 1005
        rtDataExtAddRs = 1006
        rtDataExtDefAddRs = 1007
        rtDataExtModRs = 1008
        rtEmployeeQueryRs = 1009
        rtGeneralDetailReportQueryRs = 1010
        rtGeneralSummaryReportQueryRs = 1011
        rtHostQueryRs = 1012
        rtInventorySiteQueryRs = 1013
        rtInvoiceQueryRs = 1014
        rtItemGroupQueryRs = 1015
        rtItemInventoryAssemblyQueryRs = 1016
        rtItemNonInventoryModRs = 1017
        rtItemQueryRs = 1018
        rtJournalEntryAddRs = 1019
        rtListDeletedQueryRs = 1020
        rtPayrollDetailReportQueryRs = 1021
        rtPayrollItemNonWageQueryRs = 1022
        rtPreferencesQueryRs = 1023
        rtPurchaseOrderQueryRs = 1024
        rtReceivePaymentAddRs = 1025
        rtSalesOrderModRs = 1026
        rtSalesOrderQueryRs = 1027
        rtSalesRepQueryRs = 1028
        rtCreditMemoQueryRs = 1037
        rtItemNonInventoryQueryRs = 1102
        rtVendorQueryRs = 1110
        rtDataExtDefQueryRs = 1127
        rtTransactionQueryRs = 1377
        rtItemSitesQueryRs = 1483
    End Enum

    Public Enum ENReturnRows
        rrAll
    End Enum

    Public Enum ENRqOnError
        ''' <summary>
        ''' This stub has only roeContinue and roeStop, while the SDK's ENRqOnError also has
        ''' roeRollback, which undoes the requests already processed when one fails.
        ''' </summary>
        roeContinue
        roeStop
    End Enum

    Public Enum ENSummarizeColumnsBy
        scbTotalOnly
    End Enum

    Public Enum ENSummarizeRowsBy
        srbAccount
    End Enum

    Public Enum ENTransactionDetailLevelFilter
        tdlfAll
    End Enum

    Public Enum ENTxnTypeFilter
        ttfAll
    End Enum

End Namespace
