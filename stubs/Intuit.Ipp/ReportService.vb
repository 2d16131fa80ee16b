' Stand-in for the QuickBooks Online SDK's report service (Intuit.Ipp.ReportService): computes the
' TrialBalance and GeneralLedger reports from the company file's transactions (see CompanyFile.vb).
' The company's transactions are journal lines, which read the same on an accrual or cash basis, and
' every report is summarized by Total, so accounting_method and summarize_column_by change nothing.
Namespace Intuit.Ipp.ReportService

    Public Class ReportService
        Private Shared ReadOnly glTitles As New Dictionary(Of String, String) From {
            {"tx_date", "Date"}, {"txn_type", "Transaction Type"}, {"doc_num", "Num"}, {"name", "Name"},
            {"memo", "Memo/Description"}, {"split_acc", "Split"}, {"klass_name", "Class"}, {"dept_name", "Department"},
            {"subt_nat_amount", "Amount"}, {"subt_nat_home_amount", "Amount (Home Currency)"},
            {"subt_nat_amount_home_nt", "Amount (Home Currency, excl. Tax)"}, {"subt_nat_amount_nt", "Amount (excl. Tax)"}}
        Private Const defaultGLColumns As String = "tx_date,txn_type,doc_num,name,memo,split_acc,subt_nat_amount"
        Private ReadOnly _context As ServiceContext

        Public Property accounting_method As String
        Public Property start_date As String
        Public Property end_date As String
        Public Property summarize_column_by As String
        ''' <summary>GeneralLedger columns, comma separated, in order.</summary>
        Public Property columns As String

        Public Sub New(context As ServiceContext)
            _context = context
        End Sub

        ''' <summary>
        ''' "TrialBalance": columns "", Debit, Credit; one row per account with a balance from
        ''' start_date through end_date, ColData(0) = {value = name, id = account id}; a last row of
        ''' group "GrandTotal" holds the totals in its Summary.
        ''' "GeneralLedger": one section row per account with a balance before start_date or postings
        ''' in the range: a Header (ColData(0) = name and id), Rows (a "Beginning Balance" row, then
        ''' one row per posting) and a Summary whose first cell is "Total for name" and whose amount
        ''' cells hold the sum of the postings. Amounts are invariant "0.00" strings in the account's
        ''' natural sign.
        ''' </summary>
        Public Function ExecuteReport(reportName As String) As Report
            Dim lCompany = CompanyFile.Open(_context)
            Dim fromDate = If(String.IsNullOrEmpty(start_date), Date.MinValue, CompanyFile.ParseDate(start_date))
            Dim toDate = If(String.IsNullOrEmpty(end_date), Date.Today, CompanyFile.ParseDate(end_date))
            Select Case reportName
                Case "TrialBalance"
                    Return TrialBalance(lCompany, fromDate, toDate)
                Case "GeneralLedger"
                    Return GeneralLedger(lCompany, fromDate, toDate)
                Case Else
                    Throw New ArgumentException("400 Bad Request: unsupported report '" & reportName & "'")
            End Select
        End Function

        Private Function TrialBalance(lCompany As CompanyFile, fromDate As Date, toDate As Date) As Report
            Dim lRows As New List(Of Row)
            Dim totalDebit As Decimal = 0
            Dim totalCredit As Decimal = 0
            For Each acct In lCompany.Accounts
                Dim balance = lCompany.Balance(acct.Id, fromDate, toDate)
                If balance = 0 Then Continue For
                If balance > 0 Then totalDebit += balance Else totalCredit -= balance
                lRows.Add(ColDataRow({New ColData With {.value = acct.Name, .id = acct.Id},
                                   Cell(If(balance > 0, Money(balance), "")), Cell(If(balance < 0, Money(-balance), ""))}))
            Next
            lRows.Add(New Row With {.group = "GrandTotal",
                .AnyIntuitObjects = New Object() {New Summary With {.ColData = {Cell("TOTAL"), Cell(Money(totalDebit)), Cell(Money(totalCredit))}}},
                .ItemsElementName = {ItemsChoiceType1.Summary}})
            Return New Report With {.Columns = {Col(""), Col("Debit"), Col("Credit")}, .Rows = lRows.ToArray()}
        End Function

        Private Function GeneralLedger(lCompany As CompanyFile, fromDate As Date, toDate As Date) As Report
            Dim keys = If(String.IsNullOrEmpty(columns), defaultGLColumns, columns).Split(","c).Select(Function(k) k.Trim()).ToArray()
            Dim lRows As New List(Of Row)
            For Each acct In lCompany.Accounts
                Dim acctId = acct.Id
                Dim postings = (From t In lCompany.Transactions Where t.TxnDate >= fromDate AndAlso t.TxnDate <= toDate
                                From l In t.Lines Where l.AccountId = acctId
                                Order By t.TxnDate Select t, l).ToList()
                Dim opening = If(fromDate = Date.MinValue, 0D, lCompany.Balance(acctId, Date.MinValue, fromDate.AddDays(-1)))
                If postings.Count = 0 AndAlso opening = 0 Then Continue For

                Dim detail As New List(Of Row)
                detail.Add(ColDataRow(keys.Select(Function(k) Cell(If(k = "tx_date", "Beginning Balance", ""))).ToArray()))
                Dim total As Decimal = 0
                For Each p In postings
                    Dim amount = CompanyFile.NaturalAmount(acct, p.l.Amount)
                    total += amount
                    detail.Add(ColDataRow(keys.Select(Function(k) PostingCell(lCompany, k, p.t, p.l, amount)).ToArray()))
                Next

                Dim header As New Header With {.ColData = keys.Select(Function(k, i) If(i = 0, New ColData With {.value = acct.Name, .id = acctId}, Cell(""))).ToArray()}
                Dim summary As New Summary With {.ColData = keys.Select(Function(k, i) Cell(SummaryText(k, i, acct.Name, total))).ToArray()}
                lRows.Add(New Row With {.AnyIntuitObjects = New Object() {header, New Rows With {.Row = detail.ToArray()}, summary},
                                        .ItemsElementName = {ItemsChoiceType1.Header, ItemsChoiceType1.Rows, ItemsChoiceType1.Summary}})
            Next
            Return New Report With {.Columns = keys.Select(Function(k) Col(If(glTitles.ContainsKey(k), glTitles(k), k))).ToArray(),
                                    .Rows = lRows.ToArray()}
        End Function

        Private Shared Function PostingCell(lCompany As CompanyFile, key As String, txn As Transaction, line As TransactionLine, amount As Decimal) As ColData
            Select Case key
                Case "tx_date" : Return Cell(txn.TxnDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
                Case "txn_type" : Return New ColData With {.value = txn.TxnType, .id = txn.Id}
                Case "doc_num" : Return Cell(txn.DocNum)
                Case "name" : Return Cell(txn.Name)
                Case "memo" : Return Cell(txn.Memo)
                Case "klass_name" : Return Cell(txn.ClassName)
                Case "split_acc"
                    ' The other account of a two-sided entry, else "-Split-".
                    Dim others = txn.Lines.Where(Function(o) o IsNot line).Select(Function(o) o.AccountId).Distinct().ToList()
                    If others.Count = 1 Then Return New ColData With {.value = lCompany.AccountName(others(0)), .id = others(0)}
                    Return Cell("-Split-")
                Case "subt_nat_amount", "subt_nat_home_amount", "subt_nat_amount_home_nt", "subt_nat_amount_nt"
                    Return Cell(Money(amount))
                Case Else
                    Return Cell("")
            End Select
        End Function

        ''' <summary>"Total for name" in the first column, the total in the amount columns.</summary>
        Private Shared Function SummaryText(key As String, index As Integer, accountName As String, total As Decimal) As String
            If index = 0 Then Return "Total for " & accountName
            Return If(key.StartsWith("subt_nat_"), Money(total), "")
        End Function

        Private Shared Function ColDataRow(cells As ColData()) As Row
            Return New Row With {.AnyIntuitObjects = New Object() {cells}, .ItemsElementName = {ItemsChoiceType1.ColData}}
        End Function

        Private Shared Function Cell(value As String) As ColData
            Return New ColData With {.value = value}
        End Function

        Private Shared Function Col(title As String) As Column
            Return New Column With {.ColTitle = title}
        End Function

        Private Shared Function Money(amount As Decimal) As String
            Return amount.ToString("0.00", CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
