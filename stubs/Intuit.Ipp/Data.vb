' Stand-in for the QuickBooks Online SDK's data types (Intuit.Ipp.Data), written from the program's
' callers (QBOnlineHelper, QBODAL, frmQBOSync): only the entities, preferences and report shapes
' they read.
Namespace Intuit.Ipp.Data

    Public Interface IEntity
    End Interface

    Public Class IntuitEntity
        Implements IEntity
        Public Property Id As String
        Public Property SyncToken As String
    End Class

    Public Class ReferenceType
        Public Property Value As String
    End Class

    Public Enum AccountTypeEnum
        Bank
        AccountsReceivable
        OtherCurrentAsset
        FixedAsset
        OtherAsset
        AccountsPayable
        CreditCard
        OtherCurrentLiability
        LongTermLiability
        Equity
        Income
        CostofGoodsSold
        Expense
        OtherIncome
        OtherExpense
    End Enum

    Public Enum ReportBasisEnum
        Accrual
        Cash
    End Enum

    Public Class Account
        Inherits IntuitEntity
        Public Property Name As String
        Public Property AcctNum As String
        Public Property AccountType As AccountTypeEnum
        Public Property Description As String
        ''' <summary>Natural sign: positive for a debit balance on a debit-normal account and for a
        ''' credit balance on a credit-normal one.</summary>
        Public Property CurrentBalance As Decimal
        Public Property Active As Boolean
        Public Property ParentRef As ReferenceType
    End Class

    Public Class CompanyInfo
        Inherits IntuitEntity
        Public Property CompanyName As String
        Public Property Country As String
    End Class

    Public Class Preferences
        Inherits IntuitEntity
        Public Property AccountingInfoPrefs As New CompanyAccountingPrefs
        Public Property ReportPrefs As New ReportPrefs
        Public Property CurrencyPrefs As New CurrencyPrefs
    End Class

    Public Class CompanyAccountingPrefs
        Public Property BookCloseDate As Date
        Public Property BookCloseDateSpecified As Boolean
        Public Property UseAccountNumbers As Boolean
        Public Property RequiresAccounts As Boolean
        Public Property ClassTrackingPerTxn As Boolean
        Public Property ClassTrackingPerTxnSpecified As Boolean
    End Class

    Public Class ReportPrefs
        Public Property ReportBasis As ReportBasisEnum
    End Class

    Public Class CurrencyPrefs
        Public Property MultiCurrencyEnabled As Boolean
        Public Property HomeCurrency As ReferenceType
    End Class

    Public Class GeneralLedger
    End Class

    ' Report shapes: a row holds one object per kind in AnyIntuitObjects (a whole ColData() array
    ' counts as one), named by the ItemsElementName entry at the same index.
    Public Class Report
        Public Property Columns As Column()
        Public Property Rows As Row()
    End Class

    Public Class Column
        Public Property ColTitle As String
    End Class

    Public Class Row
        Public Property AnyIntuitObjects As Object()
        Public Property ItemsElementName As ItemsChoiceType1()
        Public Property group As String
    End Class

    Public Enum ItemsChoiceType1
        ColData
        Header
        Rows
        Summary
    End Enum

    Public Class Rows
        Public Property Row As Row()
    End Class

    Public Class Header
        Public Property ColData As ColData()
    End Class

    Public Class Summary
        Public Property ColData As ColData()
    End Class

    Public Class ColData
        Public Property value As String
        Public Property id As String
    End Class

End Namespace
