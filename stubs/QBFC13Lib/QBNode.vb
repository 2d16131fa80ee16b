' Stand-in for QuickBooks Desktop's SDK (QBFC13Lib), written from the program's calls.
' Every request and answer object is a QBNode over one XML element whose children are named
' after the members the program reads or sets (ListID, ParentRef/FullName, ColData/colID ...).
' Request nodes create their element when a value is first set; answer nodes return Nothing for
' a member their element lacks, as the program expects of optional fields.
Imports System.Globalization
Imports System.Xml.Linq

Namespace QBFC13Lib

    Public Class QBNode
        <ThreadStatic> Private Shared sParent As QBNode
        <ThreadStatic> Private Shared sName As String
        <ThreadStatic> Private Shared sElem As XElement
        <ThreadStatic> Private Shared sReq As Boolean

        Friend mParent As QBNode
        Friend mName As String
        Friend mElem As XElement
        Friend mReq As Boolean

        ' Members are read-only properties initialised from the element, so the node's element is
        ' handed over through the fields above before the member initialisers run.
        Public Sub New()
            mParent = sParent : mName = sName : mElem = sElem : mReq = sReq
        End Sub

        Friend Shared Function Make(t As Type, parent As QBNode, name As String, elem As XElement, req As Boolean) As QBNode
            sParent = parent : sName = name : sElem = elem : sReq = req
            Return CType(Activator.CreateInstance(t), QBNode)
        End Function

        Friend Shared Function Make(Of T As QBNode)(parent As QBNode, name As String, elem As XElement, req As Boolean) As T
            Return CType(Make(GetType(T), parent, name, elem, req), T)
        End Function

        ''' <summary>
        ''' A request element joins its parent's element only when a value below it is first set,
        ''' and it is appended after whatever is already there, so ToXMLString lists the elements in
        ''' the order the program set them. The real QBFC writes a request's elements in qbXML
        ''' schema order, whatever the order of the calls.
        ''' </summary>
        Friend Overridable Function Ensure() As XElement
            If mElem Is Nothing Then
                mElem = New XElement(mName)
                mParent.Ensure().Add(mElem)
            End If
            Return mElem
        End Function

        Private Function Val(Of TV As {QBValueBase, New})(name As String) As TV
            If Not mReq AndAlso mElem.Element(name) Is Nothing Then Return Nothing
            Dim v As New TV
            v.mOwner = Me : v.mName = name
            Return v
        End Function

        Protected Function Str(name As String) As QBStr
            Return Val(Of QBStr)(name)
        End Function
        Protected Function Bool(name As String) As QBBool
            Return Val(Of QBBool)(name)
        End Function
        Protected Function Dat(name As String) As QBDate
            Return Val(Of QBDate)(name)
        End Function
        Protected Function Num(name As String) As QBNum
            Return Val(Of QBNum)(name)
        End Function
        Protected Function Int(name As String) As QBInt
            Return Val(Of QBInt)(name)
        End Function
        Protected Function Enm(Of TE As Structure)(name As String) As QBValue(Of TE)
            Return Val(Of QBValue(Of TE))(name)
        End Function

        ''' <summary>
        ''' Every node gets an element named after its member, OR choices included, so
        ''' ORAccountListQuery, ORReportPeriod and the like appear in ToXMLString. In real qbXML an
        ''' OR choice has no element of its own; its chosen child sits directly in the enclosing
        ''' element.
        ''' </summary>
        Protected Function Nd(Of T As QBNode)(name As String) As T
            If mReq Then Return Make(Of T)(Me, name, Nothing, True)
            Dim e As XElement = mElem.Element(name)
            Return If(e Is Nothing, Nothing, Make(Of T)(Me, name, e, False))
        End Function

        ' A list's items are the children named like the list without "List", directly under the
        ' owner's element (OwnerIDList -> OwnerID, ORJournalLineList -> ORJournalLine).
        Protected Function Ls(Of T As QBNode)(name As String) As T
            If mReq Then Return Make(Of T)(Me, name, Nothing, True)
            If mElem.Element(QBListBase.ItemOf(name)) Is Nothing Then Return Nothing
            Return Make(Of T)(Me, name, mElem, False)
        End Function

        ' Text form of a value: dates ISO, Booleans true/false, numbers invariant, enum members
        ' without their lower-case prefix (atBank -> Bank, icTxnID -> TxnID).
        Friend Shared Function Fmt(v As Object, Optional dateOnly As Boolean = False) As String
            If TypeOf v Is Date Then
                Dim d As Date = CDate(v)
                Return If(dateOnly OrElse d.TimeOfDay = TimeSpan.Zero, d.ToString("yyyy-MM-dd"), d.ToString("yyyy-MM-ddTHH:mm:ss"))
            ElseIf TypeOf v Is Boolean Then
                Return If(CBool(v), "true", "false")
            ElseIf TypeOf v Is [Enum] Then
                Return Bare(v.ToString)
            ElseIf TypeOf v Is IFormattable Then
                Return CType(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            End If
            Return CStr(v)
        End Function

        Friend Shared Function Bare(enumName As String) As String
            Return enumName.TrimStart("abcdefghijklmnopqrstuvwxyz".ToCharArray)
        End Function

        Friend Shared Function Parse(t As Type, s As String) As Object
            If t Is GetType(String) Then Return s
            If t.IsEnum Then
                For Each n As String In [Enum].GetNames(t)
                    If n = s OrElse Bare(n) = s Then Return [Enum].Parse(t, n)
                Next
                Throw New FormatException("'" & s & "' is not a value of " & t.Name)
            End If
            If t Is GetType(Date) Then Return Date.Parse(s, CultureInfo.InvariantCulture)
            If t Is GetType(Boolean) Then Return Boolean.Parse(s)
            Return Convert.ChangeType(s, t, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class QBValueBase
        Friend mOwner As QBNode
        Friend mName As String

        Friend Function Elem() As XElement
            Return If(mOwner.mElem Is Nothing, Nothing, mOwner.mElem.Element(mName))
        End Function

        Public Function GetAsString() As String
            Dim e As XElement = Elem()
            Return If(e Is Nothing, "", e.Value)
        End Function

        Public Function IsEmpty() As Boolean
            Return GetAsString() = ""
        End Function
    End Class

    Public Class QBValue(Of T)
        Inherits QBValueBase

        Public Function GetValue() As T
            Dim e As XElement = Elem()
            If e Is Nothing Then Return Nothing
            Return CType(QBNode.Parse(GetType(T), e.Value), T)
        End Function

        Public Sub SetValue(value As T, Optional asDateOnly As Boolean = False)
            Dim e As XElement = Elem()
            If e Is Nothing Then
                e = New XElement(mName)
                mOwner.Ensure().Add(e)
            End If
            e.Value = QBNode.Fmt(value, asDateOnly)
        End Sub
    End Class

    Public Class QBStr
        Inherits QBValue(Of String)
    End Class
    Public Class QBBool
        Inherits QBValue(Of Boolean)
    End Class
    Public Class QBDate
        Inherits QBValue(Of Date)
    End Class
    Public Class QBNum
        Inherits QBValue(Of Double)
    End Class
    Public Class QBInt
        Inherits QBValue(Of Integer)
    End Class

    Public Class QBListBase
        Inherits QBNode

        Friend Shared Function ItemOf(listName As String) As String
            Return If(listName.EndsWith("List"), listName.Substring(0, listName.Length - 4), listName)
        End Function

        ' The items sit directly under the owner's element (or under the answer element for a
        ' query's result list).
        Friend Overrides Function Ensure() As XElement
            If mElem Is Nothing Then mElem = mParent.Ensure()
            Return mElem
        End Function

        Friend Function Items() As List(Of XElement)
            If mElem Is Nothing Then Return New List(Of XElement)
            Return mElem.Elements(ItemOf(mName)).ToList
        End Function

        Public Function Count() As Integer
            Return Items().Count
        End Function
    End Class

    Public Class QBList(Of T As QBNode)
        Inherits QBListBase

        Public Overridable Function GetAt(index As Integer) As T
            Return Make(Of T)(Me, ItemOf(mName), Items()(index), mReq)
        End Function

        Public Function Append() As T
            Dim e As New XElement(ItemOf(mName))
            Ensure().Add(e)
            Return Make(Of T)(Me, e.Name.LocalName, e, True)
        End Function
    End Class

    Public Class QBValueList(Of T)
        Inherits QBListBase

        Public Sub Add(value As T)
            Ensure().Add(New XElement(ItemOf(mName), Fmt(value)))
        End Sub

        Public Function GetAt(index As Integer) As T
            Return CType(Parse(GetType(T), Items()(index).Value), T)
        End Function
    End Class

End Namespace
