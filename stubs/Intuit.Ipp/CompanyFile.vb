' Stand-in for a QuickBooks Online company, the data behind the SDK's query and report services.
' The company is an XML file: the one the environment variable QBO_COMPANY_FILE names, else
' SampleCompany.xml beside this DLL. Layout:
'   <Company RealmId="...">
'     <CompanyInfo CompanyName="..." Country="..."/>
'     <Preferences BookCloseDate="yyyy-MM-dd" UseAccountNumbers="true" RequiresAccounts="true"
'                  ClassTrackingPerTxn="true" ReportBasis="Accrual|Cash" MultiCurrencyEnabled="false"
'                  HomeCurrency="USD"/>   (an attribute left out is not set)
'     <Accounts><Account Id="1" Name="..." AcctNum="..." AccountType="<AccountTypeEnum name>"
'                        Description="..." Active="false" ParentRef="<parent Id>"/>...</Accounts>
'     <Transactions><Transaction Date="yyyy-MM-dd" Type="..." Num="..." Name="..." Memo="..." Class="...">
'                     <Line Account="<Id>" Debit="0.00"/><Line Account="<Id>" Credit="0.00"/>...
'                   </Transaction>...</Transactions>
'   </Company>
Namespace Intuit.Ipp.Core

    ''' <summary>
    ''' The company the stand-in services answer for. The file is read on every call, so a changed file
    ''' or variable takes effect at once. Account balances are computed from the transactions.
    ''' </summary>
    Public NotInheritable Class CompanyFile
        Friend ReadOnly Realm As String
        Friend ReadOnly Info As CompanyInfo
        Friend ReadOnly Prefs As New Preferences With {.Id = "1", .SyncToken = "0"}
        Friend ReadOnly Accounts As New List(Of Account)
        Friend ReadOnly Transactions As New List(Of Transaction)

        ' For the stand-in sign-in window: the realm and name of the company a sign-in connects to.
        Public Shared ReadOnly Property RealmId As String
            Get
                Return Open().Realm
            End Get
        End Property

        Public Shared ReadOnly Property CompanyName As String
            Get
                Return Open().Info.CompanyName
            End Get
        End Property

        Friend Shared Function Open() As CompanyFile
            Dim strPath = Environment.GetEnvironmentVariable("QBO_COMPANY_FILE")
            If String.IsNullOrEmpty(strPath) Then
                ' CodeBase is where the DLL was loaded from, also when a test runner shadow-copies it.
                strPath = Path.Combine(Path.GetDirectoryName(New Uri(GetType(CompanyFile).Assembly.CodeBase).LocalPath), "SampleCompany.xml")
            End If
            Return New CompanyFile(XDocument.Load(strPath).Root)
        End Function

        ''' <summary>
        ''' The company a request is for: one without an access token, or for a realm other than the
        ''' file's, is refused.
        ''' </summary>
        Friend Shared Function Open(context As ServiceContext) As CompanyFile
            If context.RequestValidator Is Nothing OrElse String.IsNullOrEmpty(context.RequestValidator.AccessToken) Then
                Throw New UnauthorizedAccessException("401 Unauthorized: the request has no access token")
            End If
            Dim lCompany = Open()
            If context.RealmId <> lCompany.Realm Then
                Throw New InvalidOperationException("403 Forbidden: no company with realm id '" & context.RealmId & "'")
            End If
            Return lCompany
        End Function

        Private Sub New(root As XElement)
            Realm = root.@RealmId
            Info = New CompanyInfo With {.Id = "1", .SyncToken = "0",
                .CompanyName = root.<CompanyInfo>.@CompanyName, .Country = root.<CompanyInfo>.@Country}

            Dim p = root.<Preferences>.First()
            With Prefs.AccountingInfoPrefs
                .BookCloseDateSpecified = p.@BookCloseDate IsNot Nothing
                If .BookCloseDateSpecified Then .BookCloseDate = ParseDate(p.@BookCloseDate)
                .UseAccountNumbers = p.@UseAccountNumbers = "true"
                .RequiresAccounts = p.@RequiresAccounts = "true"
                ' Specified means the preference is present in the company, whatever its value.
                .ClassTrackingPerTxnSpecified = p.@ClassTrackingPerTxn IsNot Nothing
                .ClassTrackingPerTxn = p.@ClassTrackingPerTxn = "true"
            End With
            Prefs.ReportPrefs.ReportBasis = [Enum].Parse(GetType(ReportBasisEnum), p.@ReportBasis)
            Prefs.CurrencyPrefs.MultiCurrencyEnabled = p.@MultiCurrencyEnabled = "true"
            Prefs.CurrencyPrefs.HomeCurrency = New ReferenceType With {.Value = p.@HomeCurrency}

            For Each a In root.<Accounts>.<Account>
                Dim acct As New Account With {.Id = a.@Id, .SyncToken = "0", .Name = a.@Name, .AcctNum = a.@AcctNum,
                    .AccountType = [Enum].Parse(GetType(AccountTypeEnum), a.@AccountType),
                    .Description = a.@Description, .Active = a.@Active <> "false"}
                If a.@ParentRef IsNot Nothing Then acct.ParentRef = New ReferenceType With {.Value = a.@ParentRef}
                Accounts.Add(acct)
            Next

            For Each t In root.<Transactions>.<Transaction>
                Dim txn As New Transaction With {.Id = CStr(Transactions.Count + 1), .TxnDate = ParseDate(t.@Date),
                    .TxnType = t.@Type, .DocNum = If(t.@Num, ""), .Name = If(t.@Name, ""), .Memo = If(t.@Memo, ""),
                    .ClassName = If(t.@Class, "")}
                For Each l In t.<Line>
                    txn.Lines.Add(New TransactionLine With {.AccountId = l.@Account,
                        .Amount = ParseAmount(l.@Debit) - ParseAmount(l.@Credit)})
                Next
                Transactions.Add(txn)
            Next

            For Each acct In Accounts
                acct.CurrentBalance = NaturalAmount(acct, Balance(acct.Id, Date.MinValue, Date.MaxValue))
            Next
        End Sub

        ''' <summary>Debits less credits posted to an account between two dates, both included.</summary>
        Friend Function Balance(accountId As String, fromDate As Date, toDate As Date) As Decimal
            Return Transactions.Where(Function(t) t.TxnDate >= fromDate AndAlso t.TxnDate <= toDate) _
                .SelectMany(Function(t) t.Lines).Where(Function(l) l.AccountId = accountId).Sum(Function(l) l.Amount)
        End Function

        Friend Function AccountName(accountId As String) As String
            Return Accounts.First(Function(a) a.Id = accountId).Name
        End Function

        ''' <summary>A debit-less-credit amount in the account's natural sign (credits count up on
        ''' liability, equity and income accounts).</summary>
        Friend Shared Function NaturalAmount(acct As Account, debitAmount As Decimal) As Decimal
            Select Case acct.AccountType
                Case AccountTypeEnum.AccountsPayable, AccountTypeEnum.CreditCard, AccountTypeEnum.OtherCurrentLiability,
                     AccountTypeEnum.LongTermLiability, AccountTypeEnum.Equity, AccountTypeEnum.Income, AccountTypeEnum.OtherIncome
                    Return -debitAmount
                Case Else
                    Return debitAmount
            End Select
        End Function

        Friend Shared Function ParseDate(s As String) As Date
            Return Date.ParseExact(s, "yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ParseAmount(s As String) As Decimal
            Return If(s Is Nothing, 0D, Decimal.Parse(s, CultureInfo.InvariantCulture))
        End Function
    End Class

    Friend Class Transaction
        Public Id As String
        Public TxnDate As Date
        Public TxnType As String
        Public DocNum As String
        Public Name As String
        Public Memo As String
        Public ClassName As String
        Public Lines As New List(Of TransactionLine)
    End Class

    ''' <summary>Amount is debit-positive: a credit line holds a negative amount.</summary>
    Friend Class TransactionLine
        Public AccountId As String
        Public Amount As Decimal
    End Class

End Namespace
