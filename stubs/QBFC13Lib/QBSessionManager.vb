' Stand-in for QuickBooks Desktop's SDK (QBFC13Lib), written from the program's calls: the
' session manager, the message sets and the answers' status.
'
' Which company is open: the company file (XML, see SampleCompany.xml) named by the environment
' variable QBFC_COMPANY_FILE; if that is not set, the company opened by the QuickBooks stand-in
' (QBW/QBW.vb, started as `mono QBW.exe <company.xml>`), which writes its process id and the
' file's full path into <LocalApplicationData>/QBW/open-company.txt (~/.local/share/QBW/ under
' Mono) while it runs. A state file whose process is gone is ignored. With neither, no company is
' open and OpenConnection / BeginSession throw a COMException. BeginSession reads the file;
' adds and mods write it back, so a later session sees them.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace QBFC13Lib

    Public Class QBSessionManager
        Private mConnected As Boolean
        Private mCompany As QBCompany

        Friend Shared Function OpenCompanyFile() As String
            Dim env As String = Environment.GetEnvironmentVariable("QBFC_COMPANY_FILE")
            If Not String.IsNullOrEmpty(env) Then Return env
            Dim state As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "QBW", "open-company.txt")
            If Not File.Exists(state) Then Return Nothing
            Dim lines() As String = File.ReadAllLines(state)
            Try
                If Process.GetProcessById(CInt(lines(0))).ProcessName <> "QBW" Then Return Nothing
            Catch ex As ArgumentException
                Return Nothing
            End Try
            Return lines(1)
        End Function

        ''' <summary>
        ''' appID and appName are ignored here, and no permission prompt ever appears. The real
        ''' session manager names the program to QuickBooks by appName, and QuickBooks asks the user
        ''' to allow access the first time.
        ''' </summary>
        Public Sub OpenConnection(appID As String, appName As String)
            If OpenCompanyFile() Is Nothing Then Throw New COMException("Could not start QuickBooks: no QuickBooks company file is open.")
            mConnected = True
        End Sub

        ''' <summary>
        ''' qbFile and openMode are ignored: the company always comes from OpenCompanyFile. The real
        ''' BeginSession opens the file that qbFile names, or the company already open when no file
        ''' is named, in the mode that openMode asks for.
        ''' </summary>
        Public Sub BeginSession(qbFile As String, openMode As ENOpenMode)
            If Not mConnected Then Throw New COMException("BeginSession called before OpenConnection.")
            Dim file As String = OpenCompanyFile()
            If file Is Nothing Then Throw New COMException("A QuickBooks company data file is not open.")
            Try
                mCompany = New QBCompany(file)
            Catch ex As Exception
                Throw New COMException("Could not open the QuickBooks company file " & file & ": " & ex.Message)
            End Try
        End Sub

        Public Sub EndSession()
            mCompany = Nothing
        End Sub

        Public Sub CloseConnection()
            mCompany = Nothing
            mConnected = False
        End Sub

        Private Function Company() As QBCompany
            If mCompany Is Nothing Then Throw New COMException("The QuickBooks session has not begun.")
            Return mCompany
        End Function

        ' qbXML versions 13.0 down to 1.0, with the edition's country in front outside the US.
        Public ReadOnly Property QBXMLVersionsForSession As String()
            Get
                Dim country As String = Company().Text(Company().Root, "HostRet/Country")
                If country = "US" Then country = ""
                Return Enumerable.Range(1, 13).Reverse.Select(Function(v) country & v & ".0").ToArray
            End Get
        End Property

        ''' <summary>
        ''' country is ignored, and the version holds only major.minor: 13 and 0 give "13.0", so
        ''' ToXMLString writes version="13.0" for every edition.
        ''' </summary>
        Public Function CreateMsgSetRequest(country As String, qbXMLMajorVersion As Short, qbXMLMinorVersion As Short) As IMsgSetRequest
            Return New IMsgSetRequest(qbXMLMajorVersion & "." & qbXMLMinorVersion)
        End Function

        ' One answer per request, in order; with roeStop the set ends at the first error.
        Public Function DoRequests(request As IMsgSetRequest) As IMsgSetResponse
            Dim answers As New List(Of XElement)
            For Each rq As QBNode In request.Requests
                Dim rs As XElement = Company().Process(rq.mElem)
                answers.Add(rs)
                If request.Attributes.OnError = ENRqOnError.roeStop AndAlso rs.@statusSeverity = "Error" Then Exit For
            Next
            Return New IMsgSetResponse(answers)
        End Function
    End Class

    Public Class IMsgSetRequestAttributes
        Public Property OnError As ENRqOnError
    End Class

    Public Class IMsgSetRequest
        Friend ReadOnly Requests As New List(Of QBNode)
        Private ReadOnly mVersion As String
        Public ReadOnly Property Attributes As New IMsgSetRequestAttributes

        Friend Sub New(version As String)
            mVersion = version
        End Sub

        Private Function Append(Of T As QBNode)(name As String) As T
            Dim rq As T = QBNode.Make(Of T)(Nothing, name, New XElement(name), True)
            Requests.Add(rq)
            Return rq
        End Function

        Public Function ToXMLString() As String
            Dim msgs As New XElement("QBXMLMsgsRq", New XAttribute("onError", QBNode.Fmt(Attributes.OnError)), Requests.Select(Function(r) r.mElem))
            Return New XDocument(New XProcessingInstruction("qbxml", "version=""" & mVersion & """"), New XElement("QBXML", msgs)).ToString
        End Function

        Public Function AppendAccountQueryRq() As IAccountQuery
            Return Append(Of IAccountQuery)("AccountQueryRq")
        End Function
        Public Function AppendCompanyQueryRq() As ICompanyQuery
            Return Append(Of ICompanyQuery)("CompanyQueryRq")
        End Function
        Public Function AppendPreferencesQueryRq() As IPreferencesQuery
            Return Append(Of IPreferencesQuery)("PreferencesQueryRq")
        End Function
        Public Function AppendHostQueryRq() As IHostQuery
            Return Append(Of IHostQuery)("HostQueryRq")
        End Function
        Public Function AppendDataExtDefQueryRq() As IDataExtDefQuery
            Return Append(Of IDataExtDefQuery)("DataExtDefQueryRq")
        End Function
        Public Function AppendDataExtDefAddRq() As IDataExtDefAdd
            Return Append(Of IDataExtDefAdd)("DataExtDefAddRq")
        End Function
        Public Function AppendDataExtAddRq() As IDataExtAdd
            Return Append(Of IDataExtAdd)("DataExtAddRq")
        End Function
        Public Function AppendDataExtModRq() As IDataExtMod
            Return Append(Of IDataExtMod)("DataExtModRq")
        End Function
        Public Function AppendCustomSummaryReportQueryRq() As ICustomSummaryReportQuery
            Return Append(Of ICustomSummaryReportQuery)("CustomSummaryReportQueryRq")
        End Function
        Public Function AppendGeneralDetailReportQueryRq() As IGeneralDetailReportQuery
            Return Append(Of IGeneralDetailReportQuery)("GeneralDetailReportQueryRq")
        End Function
        Public Function AppendGeneralSummaryReportQueryRq() As IGeneralSummaryReportQuery
            Return Append(Of IGeneralSummaryReportQuery)("GeneralSummaryReportQueryRq")
        End Function
        Public Function AppendPayrollDetailReportQueryRq() As IPayrollDetailReportQuery
            Return Append(Of IPayrollDetailReportQuery)("PayrollDetailReportQueryRq")
        End Function
        Public Function AppendJournalEntryAddRq() As IJournalEntryAdd
            Return Append(Of IJournalEntryAdd)("JournalEntryAddRq")
        End Function
        Public Function AppendTransactionQueryRq() As ITransactionQuery
            Return Append(Of ITransactionQuery)("TransactionQueryRq")
        End Function
        Public Function AppendCustomerQueryRq() As ICustomerQuery
            Return Append(Of ICustomerQuery)("CustomerQueryRq")
        End Function
        Public Function AppendCustomerAddRq() As ICustomerAdd
            Return Append(Of ICustomerAdd)("CustomerAddRq")
        End Function
        Public Function AppendVendorQueryRq() As IVendorQuery
            Return Append(Of IVendorQuery)("VendorQueryRq")
        End Function
        Public Function AppendEmployeeQueryRq() As IEmployeeQuery
            Return Append(Of IEmployeeQuery)("EmployeeQueryRq")
        End Function
        Public Function AppendSalesRepQueryRq() As ISalesRepQuery
            Return Append(Of ISalesRepQuery)("SalesRepQueryRq")
        End Function
        Public Function AppendPayrollItemNonWageQueryRq() As IPayrollItemNonWageQuery
            Return Append(Of IPayrollItemNonWageQuery)("PayrollItemNonWageQueryRq")
        End Function
        Public Function AppendListDeletedQueryRq() As IListDeletedQuery
            Return Append(Of IListDeletedQuery)("ListDeletedQueryRq")
        End Function
        Public Function AppendItemQueryRq() As IItemQuery
            Return Append(Of IItemQuery)("ItemQueryRq")
        End Function
        Public Function AppendItemNonInventoryQueryRq() As IItemNonInventoryQuery
            Return Append(Of IItemNonInventoryQuery)("ItemNonInventoryQueryRq")
        End Function
        Public Function AppendItemNonInventoryModRq() As IItemNonInventoryMod
            Return Append(Of IItemNonInventoryMod)("ItemNonInventoryModRq")
        End Function
        Public Function AppendItemGroupQueryRq() As IItemGroupQuery
            Return Append(Of IItemGroupQuery)("ItemGroupQueryRq")
        End Function
        Public Function AppendItemInventoryAssemblyQueryRq() As IItemInventoryAssemblyQuery
            Return Append(Of IItemInventoryAssemblyQuery)("ItemInventoryAssemblyQueryRq")
        End Function
        Public Function AppendItemSitesQueryRq() As IItemSitesQuery
            Return Append(Of IItemSitesQuery)("ItemSitesQueryRq")
        End Function
        Public Function AppendInventorySiteQueryRq() As IInventorySiteQuery
            Return Append(Of IInventorySiteQuery)("InventorySiteQueryRq")
        End Function
        Public Function AppendInvoiceQueryRq() As IInvoiceQuery
            Return Append(Of IInvoiceQuery)("InvoiceQueryRq")
        End Function
        Public Function AppendCreditMemoQueryRq() As ICreditMemoQuery
            Return Append(Of ICreditMemoQuery)("CreditMemoQueryRq")
        End Function
        Public Function AppendReceivePaymentAddRq() As IReceivePaymentAdd
            Return Append(Of IReceivePaymentAdd)("ReceivePaymentAddRq")
        End Function
        Public Function AppendSalesOrderQueryRq() As ISalesOrderQuery
            Return Append(Of ISalesOrderQuery)("SalesOrderQueryRq")
        End Function
        Public Function AppendSalesOrderModRq() As ISalesOrderMod
            Return Append(Of ISalesOrderMod)("SalesOrderModRq")
        End Function
        Public Function AppendPurchaseOrderQueryRq() As IPurchaseOrderQuery
            Return Append(Of IPurchaseOrderQuery)("PurchaseOrderQueryRq")
        End Function
    End Class

    Public Class IMsgSetResponse
        Private ReadOnly mAnswers As List(Of XElement)
        Public ReadOnly Property ResponseList As IResponseList

        Friend Sub New(answers As List(Of XElement))
            mAnswers = answers
            ResponseList = New IResponseList(answers.Select(Function(a) New IResponse(a)).ToList)
        End Sub

        Public Function ToXMLString() As String
            Return New XDocument(New XElement("QBXML", New XElement("QBXMLMsgsRs", mAnswers))).ToString
        End Function
    End Class

    Public Class IResponseList
        Private ReadOnly mItems As List(Of IResponse)

        Friend Sub New(items As List(Of IResponse))
            mItems = items
        End Sub

        Public Function Count() As Integer
            Return mItems.Count
        End Function

        Public Function GetAt(index As Integer) As IResponse
            Return mItems(index)
        End Function
    End Class

    Public Class IResponseType
        Private ReadOnly mValue As ENResponseType

        Friend Sub New(value As ENResponseType)
            mValue = value
        End Sub

        Public Function GetValue() As ENResponseType
            Return mValue
        End Function

        Public Function GetAsString() As String
            Return mValue.ToString
        End Function
    End Class

    Public Class IResponse
        Public ReadOnly Property StatusCode As Integer
        Public ReadOnly Property StatusMessage As String
        Public ReadOnly Property StatusSeverity As String
        Public ReadOnly Property Type As IResponseType
        Public ReadOnly Property Detail As Object
        Public ReadOnly Property iteratorRemainingCount As Integer
        Public ReadOnly Property iteratorID As String

        ' Detail is the list of the answer's …Ret objects for a list query (IAccountRetList ...),
        ' else its one …Ret object (ICompanyRet, IReportRet, IJournalEntryRet ...).
        Friend Sub New(rs As XElement)
            StatusCode = CInt(rs.@statusCode)
            StatusMessage = rs.@statusMessage
            StatusSeverity = rs.@statusSeverity
            Type = New IResponseType(CType([Enum].Parse(GetType(ENResponseType), "rt" & rs.Name.LocalName), ENResponseType))
            iteratorRemainingCount = CInt(If(rs.@iteratorRemainingCount, "0"))
            iteratorID = rs.@iteratorID
            Dim first As XElement = rs.Elements.FirstOrDefault
            If first Is Nothing Then Return
            Dim item As String = first.Name.LocalName
            Dim listType As Type = System.Type.GetType("QBFC13Lib.I" & item & "List")
            If rs.Name.LocalName.EndsWith("QueryRs") AndAlso listType IsNot Nothing Then
                Detail = QBNode.Make(listType, Nothing, item & "List", rs, False)
            Else
                Detail = QBNode.Make(System.Type.GetType("QBFC13Lib.I" & item), Nothing, item, first, False)
            End If
        End Sub
    End Class

End Namespace
