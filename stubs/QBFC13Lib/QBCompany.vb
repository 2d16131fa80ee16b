' Stand-in for QuickBooks Desktop's SDK (QBFC13Lib), written from the program's calls: the open
' company (an XML file, see SampleCompany.xml) and the answers computed from it.
'
' The company file holds HostRet, CompanyRet (with its DataExtRet), PreferencesRet, DataExtDefRet,
' AccountRet and the other list objects as they are answered, and the transactions as Txn
' elements with one Line per account posting (Amount signed: debit positive, credit negative).
' Account Balance/TotalBalance, FullName, the trial balance, the balance sheet, the general
' ledger and TransactionQuery are all computed from those lines, so they agree. Report rows are
' labelled like the account list: the account Name, or "number · Name" when the company uses
' account numbers; a parent account's own postings get "<label> - Other".
Imports System.Globalization
Imports System.Xml.Linq

Namespace QBFC13Lib

    Friend Class QBError
        Inherits Exception
        Friend ReadOnly Code As Integer

        Friend Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

    Friend Class QBCompany
        Friend ReadOnly Root As XElement
        Private ReadOnly mFile As String
        Private ReadOnly mDoc As XDocument
        Private ReadOnly mIterators As New Dictionary(Of String, List(Of XElement))
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private Shared ReadOnly BalanceSheetTypes() As String = {"Bank", "AccountsReceivable", "OtherCurrentAsset", "FixedAsset", "OtherAsset", "AccountsPayable", "CreditCard", "OtherCurrentLiability", "LongTermLiability", "Equity"}

        Friend Sub New(file As String)
            mFile = file
            mDoc = XDocument.Load(file, LoadOptions.PreserveWhitespace)
            Root = mDoc.Root
        End Sub

        ' New objects go on their own line before </QBCompany>, the file keeps its layout.
        Private Sub AddToCompany(e As XElement)
            Root.Add(New XText("  "), e, New XText(vbLf))
        End Sub

        Private Sub Save()
            mDoc.Save(mFile, SaveOptions.DisableFormatting)
        End Sub

        ' Text at a path of child names ("EntityRef/FullName"), "" when any step is missing.
        Friend Function Text(e As XElement, path As String) As String
            For Each part As String In path.Split("/"c).Where(Function(x) x <> "")
                If e Is Nothing Then Exit For
                e = e.Element(part)
            Next
            Return If(e Is Nothing, "", e.Value)
        End Function

        Private Shared Function Amt(d As Decimal) As String
            Return d.ToString("0.00", Inv)
        End Function

        Private Shared Function NewID() As String
            Return Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper & "-" & DateTimeOffset.UtcNow.ToUnixTimeSeconds
        End Function

        ' Answers one request: an element <Kind>Rs with status attributes and the answer objects.
        Friend Function Process(rq As XElement) As XElement
            Dim kind As String = rq.Name.LocalName.Substring(0, rq.Name.LocalName.Length - 2)
            Dim rs As New XElement(kind & "Rs")
            Try
                Select Case kind
                    Case "AccountQuery"
                        Answer(rs, rq, Root.Elements("AccountRet"), AddressOf AccountRet)
                    Case "CompanyQuery"
                        rs.Add(WithOwners(New XElement(Root.Element("CompanyRet")), rq))
                    Case "PreferencesQuery", "HostQuery"
                        rs.Add(New XElement(Root.Element(kind.Replace("Query", "Ret"))))
                    Case "DataExtDefQuery"
                        Dim owners As List(Of String) = rq.Descendants("OwnerID").Select(Function(o) o.Value).ToList
                        rs.Add(Root.Elements("DataExtDefRet").Where(Function(d) owners.Count = 0 OrElse owners.Contains(Text(d, "OwnerID"))).Reverse.Select(Function(d) New XElement(d)))
                    Case "DataExtDefAdd"
                        rs.Add(DataExtDefAdd(rq))
                    Case "DataExtAdd", "DataExtMod"
                        rs.Add(DataExtSet(rq, kind = "DataExtAdd"))
                    Case "CustomSummaryReportQuery", "GeneralSummaryReportQuery"
                        rs.Add(SummaryReport(rq, kind = "GeneralSummaryReportQuery"))
                    Case "GeneralDetailReportQuery", "PayrollDetailReportQuery"
                        rs.Add(DetailReport(rq, kind = "PayrollDetailReportQuery"))
                    Case "TransactionQuery"
                        Answer(rs, rq, TransactionRets(), Nothing)
                    Case "JournalEntryAdd"
                        rs.Add(JournalEntryAdd(rq))
                    Case "CustomerAdd"
                        rs.Add(CustomerAdd(rq))
                    Case "ItemNonInventoryMod", "SalesOrderMod"
                        rs.Add(ObjectMod(rq, kind.Replace("Mod", "Ret")))
                    Case "ReceivePaymentAdd"
                        rs.Add(ReceivePaymentAdd(rq))
                    Case "ItemQuery"
                        Dim kinds() As String = {"ItemServiceRet", "ItemNonInventoryRet", "ItemInventoryRet", "ItemSalesTaxRet", "ItemOtherChargeRet"}
                        Answer(rs, rq, Root.Elements.Where(Function(i) kinds.Contains(i.Name.LocalName)), Function(i) New XElement("ORItemRet", i))
                    Case Else
                        ' Any request type not handled above, including an Add, Mod or Delete, is
                        ' answered as a query of the matching Ret list, so an unhandled add such
                        ' as VendorAdd returns status 0 and stores nothing, unlike QuickBooks,
                        ' which carries out the change.
                        Answer(rs, rq, Root.Elements(kind.Replace("Query", "Ret")), Nothing)
                End Select
                If kind.EndsWith("Query") AndAlso Not rs.HasElements Then
                    Status(rs, 1, "Info", "A query request did not find a matching object in QuickBooks")
                Else
                    Status(rs, 0, "Info", "Status OK")
                End If
            Catch ex As QBError
                rs.RemoveAll()
                Status(rs, ex.Code, "Error", ex.Message)
            End Try
            Return rs
        End Function

        Private Shared Sub Status(rs As XElement, code As Integer, severity As String, message As String)
            rs.SetAttributeValue("statusCode", code)
            rs.SetAttributeValue("statusSeverity", severity)
            rs.SetAttributeValue("statusMessage", message)
        End Sub

        ' ---- list queries: filters, copies, MaxReturned and iterators ----

        Private Sub Answer(rs As XElement, rq As XElement, candidates As IEnumerable(Of XElement), project As Func(Of XElement, XElement))
            Dim found As List(Of XElement) = Nothing
            Dim it As String = Text(rq, "iterator")
            If it = "Continue" OrElse it = "Stop" Then
                If Not mIterators.TryGetValue(Text(rq, "iteratorID"), found) Then Throw New QBError(3175, "The iterator " & Text(rq, "iteratorID") & " is not valid.")
                If it = "Stop" Then
                    mIterators.Remove(Text(rq, "iteratorID"))
                    Return
                End If
            Else
                found = Filter(rq, candidates.ToList).Select(Function(e) WithOwners(If(project Is Nothing, New XElement(e), project(e)), rq)).ToList
            End If
            Dim max As Integer = found.Count
            Dim maxText As String = If(rq.Descendants("MaxReturned").Select(Function(m) m.Value).FirstOrDefault, "")
            If maxText <> "" Then max = Math.Min(max, CInt(maxText))
            rs.Add(found.Take(max))
            If it <> "" Then
                Dim id As String = If(it = "Continue", Text(rq, "iteratorID"), Guid.NewGuid.ToString("B"))
                mIterators(id) = found.Skip(max).ToList
                rs.SetAttributeValue("iteratorRemainingCount", found.Count - max)
                rs.SetAttributeValue("iteratorID", id)
            End If
        End Sub

        ''' <summary>
        ''' Only the filters read here take effect; others that QuickBooks applies, such as
        ''' ToModifiedDate or an AccountQuery's AccountType filter, are ignored in this stub, so
        ''' every candidate passes them.
        ''' </summary>
        Private Function Filter(rq As XElement, items As List(Of XElement)) As List(Of XElement)
            Dim active As String = Text(rq.Descendants("ActiveStatus").FirstOrDefault, "")
            If active <> "All" Then items = items.Where(Function(e) e.Element("IsActive") Is Nothing OrElse Boolean.Parse(e.Element("IsActive").Value) = (active <> "InactiveOnly")).ToList
            For Each f As XElement In rq.Descendants("FromModifiedDate")
                Dim since As Date = Date.Parse(f.Value, Inv)
                items = items.Where(Function(e) Date.Parse(Text(e, "TimeModified"), Inv) >= since).ToList
            Next
            For Each f As XElement In rq.Descendants("FromTxnDate")
                items = items.Where(Function(e) Date.Parse(Text(e, "TxnDate"), Inv) >= Date.Parse(f.Value, Inv)).ToList
            Next
            For Each f As XElement In rq.Descendants("ToTxnDate")
                items = items.Where(Function(e) Date.Parse(Text(e, "TxnDate"), Inv) <= Date.Parse(f.Value, Inv)).ToList
            Next
            For Each ids In rq.Descendants("ListID").GroupBy(Function(x) x.Parent.Name.LocalName, Function(x) x.Value)
                Select Case ids.Key
                    Case "ORAccountFilter"
                        items = items.Where(Function(e) e.Elements.Any(Function(r) r.Name.LocalName.EndsWith("AccountRef") AndAlso ids.Contains(Text(r, "ListID")))).ToList
                    Case "OREntityFilter"
                        items = items.Where(Function(e) ids.Contains(Text(e, "CustomerRef/ListID")) OrElse ids.Contains(Text(e, "VendorRef/ListID")) OrElse ids.Contains(Text(e, "EntityRef/ListID"))).ToList
                    Case Else
                        items = items.Where(Function(e) ids.Contains(Text(e, "ListID"))).ToList
                End Select
            Next
            For Each nf As XElement In rq.Descendants("NameFilter")
                Dim part As String = Text(nf, "Name").ToUpperInvariant
                Dim how As String = Text(nf, "MatchCriterion")
                items = items.Where(Function(e)
                                        Dim n As String = If(e.Element("FullName"), e.Element("Name")).Value.ToUpperInvariant
                                        Return If(how = "StartsWith", n.StartsWith(part), If(how = "EndsWith", n.EndsWith(part), n.Contains(part)))
                                    End Function).ToList
            Next
            Dim refs As List(Of String) = rq.Descendants("RefNumber").Select(Function(r) r.Value).ToList
            If refs.Count > 0 Then items = items.Where(Function(e) refs.Contains(Text(e, "RefNumber"))).ToList
            Dim delTypes As List(Of String) = rq.Descendants("ListDelType").Select(Function(r) r.Value).ToList
            If delTypes.Count > 0 Then items = items.Where(Function(e) delTypes.Contains(Text(e, "ListDelType"))).ToList
            Select Case Text(rq.Descendants("PaidStatus").FirstOrDefault, "")
                Case "NotPaidOnly" : items = items.Where(Function(e) Text(e, "IsPaid") <> "true").ToList
            End Select
            Return items
        End Function

        ' Keeps only the data extensions of the owners the request names, and the line items only
        ' when the request asks for them.
        Private Function WithOwners(e As XElement, rq As XElement) As XElement
            Dim owners As List(Of String) = rq.Elements("OwnerID").Select(Function(o) o.Value).ToList
            e.Elements("DataExtRet").Where(Function(d) Not owners.Contains(Text(d, "OwnerID"))).Remove()
            If Text(rq, "IncludeLineItems") <> "true" Then e.Elements.Where(Function(l) l.Name.LocalName Like "OR*LineRet").Remove()
            Return e
        End Function

        ' ---- accounts and postings ----

        Private Function Accounts() As IEnumerable(Of XElement)
            Return Root.Elements("AccountRet")
        End Function

        Private Function Account(listID As String) As XElement
            Return Accounts().FirstOrDefault(Function(a) Text(a, "ListID") = listID)
        End Function

        Private Function Children(parent As XElement) As IEnumerable(Of XElement)
            Return Accounts().Where(Function(a) Text(a, "ParentRef/ListID") = Text(parent, "ListID"))
        End Function

        Private Function FullName(a As XElement) As String
            Dim p As XElement = Account(Text(a, "ParentRef/ListID"))
            Return If(p Is Nothing, "", FullName(p) & ":") & Text(a, "Name")
        End Function

        Private Function Label(a As XElement) As String
            If Text(Root, "PreferencesRet/AccountingPreferences/IsUsingAccountNumbers") = "true" AndAlso Text(a, "AccountNumber") <> "" Then
                Return Text(a, "AccountNumber") & " " & ChrW(183) & " " & Text(a, "Name")
            End If
            Return Text(a, "Name")
        End Function

        Private Shared Function TxnDate(t As XElement) As Date
            Return Date.Parse(t.Element("TxnDate").Value, Inv)
        End Function

        Private Shared Function LineAmount(l As XElement) As Decimal
            Return Decimal.Parse(l.Element("Amount").Value, Inv)
        End Function

        ' Sum of the postings per account ListID, for transactions dated within [from, to].
        Private Function Balances(from As Date, [to] As Date) As Dictionary(Of String, Decimal)
            Dim sums As New Dictionary(Of String, Decimal)
            For Each t As XElement In Root.Elements("Txn").Where(Function(x) TxnDate(x) >= from AndAlso TxnDate(x) <= [to])
                For Each l As XElement In t.Elements("Line")
                    Dim id As String = Text(l, "AccountRef/ListID")
                    sums(id) = If(sums.ContainsKey(id), sums(id), 0D) + LineAmount(l)
                Next
            Next
            Return sums
        End Function

        Private Function Own(sums As Dictionary(Of String, Decimal), a As XElement) As Decimal
            Dim v As Decimal = 0
            sums.TryGetValue(Text(a, "ListID"), v)
            Return v
        End Function

        Private Function Total(sums As Dictionary(Of String, Decimal), a As XElement) As Decimal
            Return Own(sums, a) + Children(a).Sum(Function(c) Total(sums, c))
        End Function

        Private Function AccountRet(a As XElement) As XElement
            Dim r As New XElement(a)
            Dim sums As Dictionary(Of String, Decimal) = Balances(Date.MinValue, Date.MaxValue)
            r.Element("Name").AddAfterSelf(New XElement("FullName", FullName(a)))
            If r.Element("ParentRef") IsNot Nothing Then r.Element("ParentRef").Add(New XElement("FullName", FullName(Account(Text(a, "ParentRef/ListID")))))
            r.Add(New XElement("Balance", Amt(Own(sums, a))), New XElement("TotalBalance", Amt(Total(sums, a))))
            Return r
        End Function

        ' ---- reports ----

        Private Sub Period(rq As XElement, ByRef from As Date, ByRef [to] As Date)
            from = Date.MinValue : [to] = Date.MaxValue
            If Text(rq, "ORReportPeriod/ReportDateMacro") = "All" Then Return
            Dim f As String = Text(rq, "ORReportPeriod/ReportPeriod/FromReportDate")
            Dim t As String = Text(rq, "ORReportPeriod/ReportPeriod/ToReportDate")
            If f <> "" Then from = Date.Parse(f, Inv)
            If t <> "" Then [to] = Date.Parse(t, Inv)
        End Sub

        Private Shared Function ColData(colID As Integer, value As String) As XElement
            Return New XElement("ColData", New XElement("colID", colID), New XElement("value", value))
        End Function

        Private Shared Function Row(kind As String, label As String, amount As Decimal) As XElement
            Return New XElement("ORReportData", New XElement(kind, ColData(1, label), ColData(2, Amt(amount))))
        End Function

        ' The trial balance (custom summary by account, one total column) or the balance sheet
        ' (balance-sheet accounts only): column 1 the label, column 2 the amount.
        Private Function SummaryReport(rq As XElement, balanceSheet As Boolean) As XElement
            Dim from, [to] As Date
            Period(rq, from, [to])
            Dim sums As Dictionary(Of String, Decimal) = Balances(from, [to])
            Dim data As New XElement("ReportData")
            Dim shown As Func(Of XElement, Boolean) = Function(a) Text(a, "AccountType") <> "NonPosting" AndAlso (Not balanceSheet OrElse BalanceSheetTypes.Contains(Text(a, "AccountType")))
            AddRows(data, Accounts().Where(Function(a) a.Element("ParentRef") Is Nothing AndAlso shown(a)), sums, shown)
            data.Add(Row("SubtotalRow", "TOTAL", Accounts().Where(shown).Sum(Function(a) Own(sums, a))))
            Return New XElement("ReportRet", data)
        End Function

        Private Sub AddRows(data As XElement, level As IEnumerable(Of XElement), sums As Dictionary(Of String, Decimal), shown As Func(Of XElement, Boolean))
            For Each a As XElement In level
                Dim subs As List(Of XElement) = Children(a).Where(shown).ToList
                If subs.Count = 0 Then
                    data.Add(Row("DataRow", Label(a), Own(sums, a)))
                Else
                    data.Add(New XElement("ORReportData", New XElement("TextRow", New XElement("value", Label(a)))))
                    AddRows(data, subs, sums, shown)
                    data.Add(Row("DataRow", Label(a) & " - Other", Own(sums, a)))
                    data.Add(Row("SubtotalRow", "Total " & Label(a), Total(sums, a)))
                End If
            Next
        End Sub

        ' Transaction list by date (or payroll item detail): one data row per posting in the period,
        ' the columns in the order of IncludeColumnList with colID = 1 + position.
        Private Function DetailReport(rq As XElement, payroll As Boolean) As XElement
            Dim from, [to] As Date
            Period(rq, from, [to])
            Dim columns As List(Of String) = rq.Elements("IncludeColumn").Select(Function(c) c.Value).ToList
            Dim data As New XElement("ReportData")
            Dim sum As Decimal = 0
            For Each t As XElement In Root.Elements("Txn").Where(Function(x) TxnDate(x) >= from AndAlso TxnDate(x) <= [to]).OrderBy(Function(x) TxnDate(x))
                Dim lines As List(Of XElement) = t.Elements("Line").ToList
                For Each l As XElement In lines
                    If payroll AndAlso l.Element("PayrollItemRef") Is Nothing Then Continue For
                    Dim r As New XElement("DataRow")
                    For c As Integer = 0 To columns.Count - 1
                        Dim v As String = Column(columns(c), t, l, lines)
                        If v <> "" Then r.Add(ColData(c + 2, v))
                    Next
                    data.Add(New XElement("ORReportData", r))
                    sum += LineAmount(l)
                Next
            Next
            Dim totalRow As New XElement("SubtotalRow", ColData(1, "TOTAL"))
            If columns.Contains("Amount") Then totalRow.Add(ColData(columns.IndexOf("Amount") + 2, Amt(sum)))
            data.Add(New XElement("ORReportData", totalRow))
            Return New XElement("ReportRet", data)
        End Function

        Private Function Column(name As String, t As XElement, l As XElement, lines As List(Of XElement)) As String
            Dim amount As Decimal = LineAmount(l)
            Dim entity As String = If(l.Element("EntityRef") IsNot Nothing, Text(l, "EntityRef/FullName"), Text(t, "EntityRef/FullName"))
            Select Case name
                Case "ModifiedTime" : Return Text(t, "TimeModified")
                Case "LastModifiedBy" : Return Text(t, "LastModifiedBy")
                Case "Date" : Return Text(t, "TxnDate")
                Case "TxnType" : Return Text(t, "TxnType")
                Case "TxnNumber" : Return Text(t, "TxnNumber")
                Case "RefNumber" : Return Text(t, "RefNumber")
                Case "TxnID" : Return Text(t, "TxnID")
                Case "Name", "SourceName" : Return entity
                Case "NameAccountNumber"
                    Return Root.Elements.Where(Function(e) e.Element("AccountNumber") IsNot Nothing AndAlso Text(e, "Name") = entity AndAlso e.Name.LocalName <> "AccountRet").Select(Function(e) Text(e, "AccountNumber")).FirstOrDefault
                Case "Account" : Return Label(Account(Text(l, "AccountRef/ListID")))
                Case "SplitAccount"
                    If lines.Count <> 2 Then Return "-SPLIT-"
                    Return Label(Account(Text(lines.First(Function(o) o IsNot l), "AccountRef/ListID")))
                Case "Memo" : Return If(l.Element("Memo") IsNot Nothing, Text(l, "Memo"), Text(t, "Memo"))
                Case "Class" : Return Text(l, "ClassRef/FullName")
                Case "Item" : Return Text(l, "ItemRef/FullName")
                Case "PayrollItem" : Return Text(l, "PayrollItemRef/FullName")
                Case "ClearedStatus" : Return Text(l, "ClearedStatus")
                Case "Debit" : Return If(amount > 0, Amt(amount), "")
                Case "Credit" : Return If(amount < 0, Amt(-amount), "")
                Case "Amount" : Return Amt(amount)
            End Select
            Return ""
        End Function

        ' One TransactionRet per posting.
        Private Function TransactionRets() As IEnumerable(Of XElement)
            Return Root.Elements("Txn").SelectMany(Function(t) t.Elements("Line").Select(Function(l, i) New XElement("TransactionRet",
                t.Element("TxnType"), t.Element("TxnID"), New XElement("TxnLineID", Text(t, "TxnID") & "-" & (i + 1)),
                t.Element("TimeCreated"), t.Element("TimeModified"), If(l.Element("EntityRef"), t.Element("EntityRef")),
                New XElement("AccountRef", New XElement("ListID", Text(l, "AccountRef/ListID")), New XElement("FullName", FullName(Account(Text(l, "AccountRef/ListID"))))),
                t.Element("TxnDate"), t.Element("RefNumber"), l.Element("Amount"), If(l.Element("Memo"), t.Element("Memo")))))
        End Function

        ' ---- adds and mods ----

        Private Function DataExtDefAdd(rq As XElement) As XElement
            Dim owner As String = Text(rq, "OwnerID"), name As String = Text(rq, "DataExtName")
            If Root.Elements("DataExtDefRet").Any(Function(d) Text(d, "OwnerID") = owner AndAlso Text(d, "DataExtName") = name) Then
                Throw New QBError(3100, "The name """ & name & """ of the data extension is already in use.")
            End If
            Dim nextID As Integer = 1 + Root.Elements("DataExtDefRet").Select(Function(d) CInt(Text(d, "DataExtID"))).DefaultIfEmpty(0).Max
            Dim def As New XElement("DataExtDefRet", New XElement("OwnerID", owner), New XElement("DataExtID", nextID),
                New XElement("DataExtName", name), rq.Element("DataExtType"), rq.Elements("AssignToObject"),
                New XElement("DataExtListRequire", "false"), New XElement("DataExtTxnRequire", "false"))
            AddToCompany(def)
            Save()
            Return New XElement(def)
        End Function

        ' DataExtAdd / DataExtMod on the company (OtherDataExtType Company) or on the list object that
        ' ListObjRef names; the definition must exist. Mod sets the value, adding it when missing.
        Private Function DataExtSet(rq As XElement, add As Boolean) As XElement
            Dim owner As String = Text(rq, "OwnerID"), name As String = Text(rq, "DataExtName")
            Dim def As XElement = Root.Elements("DataExtDefRet").FirstOrDefault(Function(d) Text(d, "OwnerID") = owner AndAlso Text(d, "DataExtName") = name)
            If def Is Nothing Then Throw New QBError(3120, "There is no data extension definition named """ & name & """ for owner " & owner & ".")
            Dim target As XElement
            If rq.Descendants("OtherDataExtType").Any Then
                target = Root.Element("CompanyRet")
            Else
                Dim ref As XElement = rq.Descendants("ListObjRef").First
                target = Root.Elements.FirstOrDefault(Function(e) If(ref.Element("ListID") IsNot Nothing, Text(e, "ListID") = Text(ref, "ListID"), Text(e, "FullName") = Text(ref, "FullName")))
                If target Is Nothing Then Throw New QBError(500, "The object named by ListObjRef was not found.")
            End If
            Dim ext As XElement = target.Elements("DataExtRet").FirstOrDefault(Function(d) Text(d, "OwnerID") = owner AndAlso Text(d, "DataExtName") = name)
            If ext IsNot Nothing AndAlso add Then Throw New QBError(3100, "The data extension """ & name & """ already has a value.")
            If ext Is Nothing Then
                ext = New XElement("DataExtRet", New XElement("OwnerID", owner), New XElement("DataExtName", name), def.Element("DataExtType"), New XElement("DataExtValue"))
                target.Add(ext)
            End If
            ext.SetElementValue("DataExtValue", Text(rq, "DataExtValue"))
            Save()
            Return New XElement(ext)
        End Function

        ' A balanced journal entry on existing accounts becomes a transaction; the answer echoes it.
        Private Function JournalEntryAdd(rq As XElement) As XElement
            Dim now As String = QBNode.Fmt(Date.Now)
            Dim txnID As String = NewID()
            Dim txn As New XElement("Txn", New XElement("TxnID", txnID), New XElement("TxnType", "JournalEntry"), rq.Element("TxnDate"),
                New XElement("TxnNumber", 1 + Root.Elements("Txn").Select(Function(x) CInt(Val(Text(x, "TxnNumber")))).DefaultIfEmpty(0).Max),
                rq.Element("RefNumber"), New XElement("TimeCreated", now), New XElement("TimeModified", now), New XElement("EditSequence", DateTimeOffset.UtcNow.ToUnixTimeSeconds))
            Dim echo As New XElement("JournalEntryRet", txn.Elements.Where(Function(e) e.Name.LocalName <> "TxnType"),
                New XElement("IsAdjustment", If(rq.Element("IsAdjustment") Is Nothing, "false", Text(rq, "IsAdjustment"))))
            Dim balance As Decimal = 0
            Dim n As Integer = 0
            For Each side As XElement In rq.Elements("ORJournalLine").Elements
                n += 1
                Dim ref As XElement = side.Element("AccountRef")
                Dim acct As XElement = Accounts().FirstOrDefault(Function(a) Text(ref, "ListID") = Text(a, "ListID") OrElse (ref.Element("ListID") Is Nothing AndAlso Text(ref, "FullName") = FullName(a)))
                If acct Is Nothing Then Throw New QBError(3140, "There is an invalid reference to QuickBooks Account """ & Text(ref, "ListID") & Text(ref, "FullName") & """ in the Journal Entry.")
                Dim amount As Decimal = Math.Abs(Decimal.Parse(Text(side, "Amount"), Inv)) * If(side.Name.LocalName = "JournalDebitLine", 1, -1)
                balance += amount
                txn.Add(New XElement("Line", New XElement("AccountRef", New XElement("ListID", Text(acct, "ListID"))), New XElement("Amount", Amt(amount)), side.Element("Memo"), side.Element("ClassRef")))
                echo.Add(New XElement("ORJournalLine", New XElement(side.Name, New XElement("TxnLineID", txnID & "-" & n),
                    New XElement("AccountRef", New XElement("ListID", Text(acct, "ListID")), New XElement("FullName", FullName(acct))),
                    New XElement("Amount", Amt(Math.Abs(amount))), side.Element("Memo"), side.Element("ClassRef"))))
            Next
            If balance <> 0 Then Throw New QBError(3060, "The transaction is not in balance: debits and credits differ by " & Amt(balance) & ".")
            AddToCompany(txn)
            Save()
            Return echo
        End Function

        Private Function CustomerAdd(rq As XElement) As XElement
            Dim name As String = Text(rq, "Name")
            ' The duplicate check looks only at CustomerRet, while QuickBooks also refuses a name
            ' that is already used by a vendor, employee or other name.
            If Root.Elements("CustomerRet").Any(Function(c) Text(c, "FullName") = name) Then Throw New QBError(3100, "The name """ & name & """ of the list element is already in use.")
            Dim now As String = QBNode.Fmt(Date.Now)
            ' Only Name, BillAddress and ShipAddress are taken from the request, and FullName is
            ' the bare Name even when the request gives a ParentRef; QuickBooks stores the other
            ' supplied fields and builds a job's FullName as "Parent:Child".
            Dim cust As New XElement("CustomerRet", New XElement("ListID", NewID()), New XElement("TimeCreated", now), New XElement("TimeModified", now),
                New XElement("EditSequence", DateTimeOffset.UtcNow.ToUnixTimeSeconds), rq.Element("Name"), New XElement("FullName", name), New XElement("IsActive", "true"),
                New XElement("Sublevel", 0), rq.Element("BillAddress"), rq.Element("ShipAddress"), New XElement("Balance", "0.00"), New XElement("TotalBalance", "0.00"))
            AddToCompany(cust)
            Save()
            Return New XElement(cust)
        End Function

        ' ItemNonInventoryMod (bar code, sales price) and SalesOrderMod (IsToBePrinted) on an object
        ' whose EditSequence matches.
        Private Function ObjectMod(rq As XElement, retName As String) As XElement
            Dim idName As String = If(rq.Element("TxnID") IsNot Nothing, "TxnID", "ListID")
            Dim obj As XElement = Root.Elements(retName).FirstOrDefault(Function(e) Text(e, idName) = Text(rq, idName))
            If obj Is Nothing Then Throw New QBError(500, "The object " & Text(rq, idName) & " was not found.")
            If Text(obj, "EditSequence") <> Text(rq, "EditSequence") Then Throw New QBError(3200, "The provided edit sequence """ & Text(rq, "EditSequence") & """ is out-of-date.")
            ' Only IsToBePrinted, the bar code value and SalesPrice are applied, and any other
            ' field in the Mod request is ignored, unlike QuickBooks, which changes every
            ' modifiable field the request supplies.
            If rq.Element("IsToBePrinted") IsNot Nothing Then obj.SetElementValue("IsToBePrinted", Text(rq, "IsToBePrinted"))
            If rq.Element("BarCode") IsNot Nothing Then obj.SetElementValue("BarCodeValue", Text(rq, "BarCode/BarCodeValue"))
            If rq.Descendants("SalesPrice").Any Then
                If obj.Element("ORSalesPurchase") Is Nothing Then obj.Add(New XElement("ORSalesPurchase"))
                If obj.Element("ORSalesPurchase").Element("SalesAndPurchase") Is Nothing Then obj.Element("ORSalesPurchase").Add(New XElement("SalesAndPurchase"))
                obj.Element("ORSalesPurchase").Element("SalesAndPurchase").SetElementValue("SalesPrice", rq.Descendants("SalesPrice").First.Value)
            End If
            obj.SetElementValue("TimeModified", QBNode.Fmt(Date.Now))
            obj.SetElementValue("EditSequence", DateTimeOffset.UtcNow.ToUnixTimeSeconds)
            Save()
            Return New XElement(obj)
        End Function

        ' Applies credit memos to invoices: each invoice's balance and each credit's remainder drop
        ' by the amount applied (no money moves, so no posting).
        Private Function ReceivePaymentAdd(rq As XElement) As XElement
            For Each applied As XElement In rq.Descendants("AppliedToTxnAdd")
                Dim invoice As XElement = Root.Elements("InvoiceRet").FirstOrDefault(Function(i) Text(i, "TxnID") = Text(applied, "TxnID"))
                If invoice Is Nothing Then Throw New QBError(3120, "Invoice " & Text(applied, "TxnID") & " was not found.")
                For Each sc As XElement In applied.Elements("SetCredit")
                    Dim credit As XElement = Root.Elements("CreditMemoRet").FirstOrDefault(Function(c) Text(c, "TxnID") = Text(sc, "CreditTxnID"))
                    If credit Is Nothing Then Throw New QBError(3120, "Credit memo " & Text(sc, "CreditTxnID") & " was not found.")
                    Dim amount As Decimal = Decimal.Parse(Text(sc, "AppliedAmount"), Inv)
                    invoice.SetElementValue("BalanceRemaining", Amt(Decimal.Parse(Text(invoice, "BalanceRemaining"), Inv) - amount))
                    invoice.SetElementValue("IsPaid", If(Decimal.Parse(Text(invoice, "BalanceRemaining"), Inv) = 0, "true", "false"))
                    credit.SetElementValue("CreditRemaining", Amt(Decimal.Parse(Text(credit, "CreditRemaining"), Inv) - amount))
                Next
            Next
            ' TotalAmount is always "0.00" here, whatever amount the request gives, and the answer
            ' lists no applied transactions; QuickBooks records the payment's TotalAmount as
            ' requested.
            Dim payment As New XElement("ReceivePaymentRet", New XElement("TxnID", NewID()), rq.Element("TxnDate"), rq.Element("RefNumber"), rq.Element("CustomerRef"), rq.Element("ARAccountRef"), New XElement("TotalAmount", "0.00"))
            AddToCompany(payment)
            Save()
            Return New XElement(payment)
        End Function
    End Class

End Namespace
