' Stand-in for Internet Explorer's mshtml interop assembly (Microsoft.mshtml), which is not
' available here; IE is a host program. Only the members this program uses. Nothing here talks
' to IE: a document is built from a page's HTML with HtmlAgilityPack, its elements read and write
' that HTML as IE's DOM would (value, type, checked, selected), and a form's submit() hands the
' post data to the browser stand-in (SHDocVw), which navigates with it.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text
Imports HtmlAgilityPack

Namespace mshtml

    ''' <summary>IHTMLDocument. The program only passes it around (Win32.IE, IE.IEDom).</summary>
    <Guid("626FC520-A41E-11CF-A731-00A0C9082637")>
    Public Interface IHTMLDocument
    End Interface

    <Guid("332C4425-26CB-11D0-B483-00C04FD90119")>
    Public Interface IHTMLDocument2
        Inherits IHTMLDocument
        Property domain As String
        ReadOnly Property readyState As String
        ReadOnly Property activeElement As IHTMLElement
    End Interface

    Public Interface DispHTMLDocument
        Property url As String
        Property domain As String
        ReadOnly Property forms As IHTMLElementCollection
        Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection
    End Interface

    ''' <summary>The HTML document coclass interface.</summary>
    Public Interface HTMLDocument
        Inherits DispHTMLDocument
    End Interface

    ''' <summary>The event object IE passes to the document events.</summary>
    Public Interface IHTMLEventObj
    End Interface

    ''' <summary>
    ''' Document events dispinterface; its GUID is the one the program asks the document's
    ''' connection point container for. Only the member the program's sink implements.
    ''' </summary>
    <Guid("3050F613-98B5-11CF-BB82-00AA00BDCE0B")>
    Public Interface HTMLDocumentEvents2
        Sub onactivate(ByVal pEvtObj As IHTMLEventObj)
    End Interface

    ''' <summary>Event interface of the document; the program only casts to it.</summary>
    Public Interface HTMLDocumentEvents2_Event
    End Interface

    ''' <summary>
    ''' A page's document. New(html, url) parses the page; New() is an empty document. The
    ''' connection point container hands out the HTMLDocumentEvents2 point (sinks are only kept).
    ''' </summary>
    Public Class HTMLDocumentClass
        Implements HTMLDocument, IHTMLDocument2, HTMLDocumentEvents2_Event, UCOMIConnectionPointContainer

        Private ReadOnly _html As New HtmlAgilityPack.HtmlDocument()
        Private ReadOnly _points As New Dictionary(Of Guid, ConnectionPoint)

        ''' <summary>Raised by a form's submit(): the browser stand-in navigates with it.</summary>
        Public Event Submitting(ByVal action As String, ByVal postData As Byte())

        Public Sub New()
            Me.New("", "")
        End Sub

        Public Sub New(ByVal html As String, ByVal url As String)
            _html.OptionFixNestedTags = True
            _html.LoadHtml(If(html, ""))
            Me.url = If(url, "")
            Dim u As Uri = Nothing
            If Uri.TryCreate(Me.url, UriKind.Absolute, u) Then domain = u.Host
        End Sub

        Public Property url As String = "" Implements DispHTMLDocument.url

        Public Property domain As String = "" Implements DispHTMLDocument.domain, IHTMLDocument2.domain

        Public ReadOnly Property readyState As String Implements IHTMLDocument2.readyState
            Get
                Return "complete"
            End Get
        End Property

        Public ReadOnly Property activeElement As IHTMLElement Implements IHTMLDocument2.activeElement
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property forms As IHTMLElementCollection Implements DispHTMLDocument.forms
            Get
                Return getElementsByTagName("form")
            End Get
        End Property

        Public Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection Implements DispHTMLDocument.getElementsByTagName
            Return HTMLElementClass.Descendants(_html.DocumentNode, v, Me)
        End Function

        Friend Sub Submit(ByVal action As String, ByVal postData As Byte())
            RaiseEvent Submitting(action, postData)
        End Sub

        Public Sub FindConnectionPoint(ByRef riid As Guid, ByRef ppCP As UCOMIConnectionPoint) Implements UCOMIConnectionPointContainer.FindConnectionPoint
            If Not _points.ContainsKey(riid) Then _points(riid) = New ConnectionPoint(riid, Me)
            ppCP = _points(riid)
        End Sub

        Public Sub EnumConnectionPoints(ByRef ppEnum As UCOMIEnumConnectionPoints) Implements UCOMIConnectionPointContainer.EnumConnectionPoints
            ppEnum = Nothing
        End Sub
    End Class

    Public Interface IHTMLElement
        ReadOnly Property tagName As String
        ''' <summary>An IHTMLElementCollection in IE.</summary>
        ReadOnly Property children As Object
        Function getAttribute(ByVal strAttributeName As String, Optional ByVal lFlags As Integer = 0) As Object
        Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object, Optional ByVal lFlags As Integer = 1)
        ''' <summary>
        ''' In IE this is a member of IHTMLElement2; Autofiller calls it on an IHTMLElement.
        ''' </summary>
        Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection
    End Interface

    Public Interface IHTMLElementCollection
        Inherits IEnumerable
        ReadOnly Property length As Integer
    End Interface

    ''' <summary>The form element coclass interface.</summary>
    Public Interface HTMLFormElement
        Sub submit()
    End Interface

    Public Interface IHTMLFrameBase
        Property src As String
        Property name As String
    End Interface

    ''' <summary>
    ''' An element over its HtmlAgilityPack node. getAttribute/setAttribute follow IE for the
    ''' properties the program reads: "value" (the current value of input, option, select and
    ''' textarea), "type" ("text" when missing, "select-one"/"select-multiple", "textarea") and the
    ''' flags checked, selected, multiple, disabled (Boolean). Names are matched ignoring case.
    ''' </summary>
    Public Class HTMLElementClass
        Implements IHTMLElement

        Protected ReadOnly Node As HtmlNode
        Protected ReadOnly Document As HTMLDocumentClass

        Friend Sub New(ByVal node As HtmlNode, ByVal doc As HTMLDocumentClass)
            Me.Node = node
            Me.Document = doc
        End Sub

        Friend Shared Function Wrap(ByVal node As HtmlNode, ByVal doc As HTMLDocumentClass) As HTMLElementClass
            If node.Name = "form" Then Return New HTMLFormElementClass(node, doc)
            Return New HTMLElementClass(node, doc)
        End Function

        Friend Shared Function Descendants(ByVal root As HtmlNode, ByVal tag As String, ByVal doc As HTMLDocumentClass) As HTMLElementList
            Dim list As New HTMLElementList()
            Dim t As String = tag.ToLowerInvariant()
            For Each n As HtmlNode In root.Descendants()
                If n.NodeType = HtmlNodeType.Element AndAlso (t = "*" OrElse n.Name = t) Then list.Add(Wrap(n, doc))
            Next
            Return list
        End Function

        Public ReadOnly Property tagName As String Implements IHTMLElement.tagName
            Get
                Return Node.Name.ToUpperInvariant()
            End Get
        End Property

        Public ReadOnly Property children As Object Implements IHTMLElement.children
            Get
                Dim list As New HTMLElementList()
                For Each n As HtmlNode In Node.ChildNodes
                    If n.NodeType = HtmlNodeType.Element Then list.Add(Wrap(n, Document))
                Next
                Return list
            End Get
        End Property

        Public Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection Implements IHTMLElement.getElementsByTagName
            Return Descendants(Node, v, Document)
        End Function

        Public Function getAttribute(ByVal strAttributeName As String, Optional ByVal lFlags As Integer = 0) As Object Implements IHTMLElement.getAttribute
            Dim name As String = strAttributeName.ToLowerInvariant()
            Select Case name
                Case "value"
                    Return CurrentValue()
                Case "type"
                    Return ElementType()
                Case "checked", "selected", "multiple", "disabled"
                    Return Not Node.Attributes(name) Is Nothing
            End Select
            If Node.Attributes(name) Is Nothing Then Return Nothing
            Return HtmlEntity.DeEntitize(Node.Attributes(name).Value)
        End Function

        Public Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object, Optional ByVal lFlags As Integer = 1) Implements IHTMLElement.setAttribute
            Dim name As String = strAttributeName.ToLowerInvariant()
            Select Case name
                Case "checked", "selected", "multiple", "disabled"
                    If CBool(AttributeValue) Then
                        ' A radio button or the option of a single select turns the others off
                        If name = "checked" AndAlso ElementType() = "radio" Then
                            For Each r As HTMLElementClass In Descendants(OwnerForm(), "input", Document)
                                If r.ElementType() = "radio" AndAlso String.Equals(r.getAttribute("name"), getAttribute("name")) Then r.Node.Attributes.Remove("checked")
                            Next
                        ElseIf name = "selected" AndAlso Not Node.ParentNode Is Nothing AndAlso Node.ParentNode.Attributes("multiple") Is Nothing Then
                            For Each o As HtmlNode In Node.ParentNode.Elements("option")
                                o.Attributes.Remove("selected")
                            Next
                        End If
                        Node.SetAttributeValue(name, name)
                    Else
                        Node.Attributes.Remove(name)
                    End If
                Case "value"
                    If Node.Name = "textarea" Then
                        Node.InnerHtml = HtmlEntity.Entitize(CStr(AttributeValue))
                    Else
                        Node.SetAttributeValue("value", HtmlEntity.Entitize(CStr(AttributeValue), True, True))
                    End If
                Case Else
                    Node.SetAttributeValue(name, HtmlEntity.Entitize(CStr(AttributeValue), True, True))
            End Select
        End Sub

        Friend Function ElementType() As String
            Select Case Node.Name
                Case "input"
                    Dim t As String = Node.GetAttributeValue("type", "")
                    If t = "" Then Return "text"
                    Return t.ToLowerInvariant()
                Case "select"
                    If Node.Attributes("multiple") Is Nothing Then Return "select-one"
                    Return "select-multiple"
                Case "textarea"
                    Return "textarea"
                Case "button"
                    Return Node.GetAttributeValue("type", "submit").ToLowerInvariant()
            End Select
            Return Nothing
        End Function

        Friend Function CurrentValue() As String
            Select Case Node.Name
                Case "option"
                    If Node.Attributes("value") Is Nothing Then Return HtmlEntity.DeEntitize(Node.InnerText).Trim()
                Case "textarea"
                    Return HtmlEntity.DeEntitize(Node.InnerText)
                Case "select"
                    Dim sel As List(Of String) = SelectedValues()
                    If sel.Count = 0 Then Return ""
                    Return sel(0)
                Case "input"
                    If Node.Attributes("value") Is Nothing Then
                        Dim t As String = ElementType()
                        If t = "checkbox" OrElse t = "radio" Then Return "on"
                        Return ""
                    End If
            End Select
            If Node.Attributes("value") Is Nothing Then Return Nothing
            Return HtmlEntity.DeEntitize(Node.Attributes("value").Value)
        End Function

        ''' <summary>The values a select posts: the selected options, or its first one.</summary>
        Friend Function SelectedValues() As List(Of String)
            Dim values As New List(Of String)
            Dim first As String = Nothing
            For Each o As HtmlNode In Node.Descendants("option")
                Dim opt As New HTMLElementClass(o, Document)
                If first Is Nothing Then first = opt.CurrentValue()
                If Not o.Attributes("selected") Is Nothing Then values.Add(opt.CurrentValue())
            Next
            If values.Count = 0 AndAlso Not first Is Nothing AndAlso Node.Attributes("multiple") Is Nothing Then values.Add(first)
            Return values
        End Function

        Private Function OwnerForm() As HtmlNode
            Dim n As HtmlNode = Node.ParentNode
            While Not n Is Nothing AndAlso n.Name <> "form"
                n = n.ParentNode
            End While
            If n Is Nothing Then Return Node.OwnerDocument.DocumentNode
            Return n
        End Function
    End Class

    ''' <summary>
    ''' A form: submit() builds the post data of its fields as IE does (name=value, URL encoded,
    ''' joined by "&amp;", checkboxes and radio buttons only when checked, no buttons) and hands it
    ''' with the resolved action to the document. A GET form puts it in the address instead. The
    ''' post buffer ends with a null byte, as IE's PostData.
    ''' </summary>
    Public Class HTMLFormElementClass
        Inherits HTMLElementClass
        Implements HTMLFormElement

        Friend Sub New(ByVal node As HtmlNode, ByVal doc As HTMLDocumentClass)
            MyBase.New(node, doc)
        End Sub

        Public Sub submit() Implements HTMLFormElement.submit
            Dim pairs As New List(Of String)
            For Each el As HTMLElementClass In getElementsByTagName("*")
                Dim name As String = CStr(el.getAttribute("name"))
                If String.IsNullOrEmpty(name) OrElse CBool(el.getAttribute("disabled")) Then Continue For
                Select Case el.tagName
                    Case "INPUT"
                        Select Case el.ElementType()
                            Case "submit", "image", "button", "reset", "file"
                            Case "checkbox", "radio"
                                If CBool(el.getAttribute("checked")) Then pairs.Add(Pair(name, el.CurrentValue()))
                            Case Else
                                pairs.Add(Pair(name, el.CurrentValue()))
                        End Select
                    Case "SELECT"
                        For Each v As String In el.SelectedValues()
                            pairs.Add(Pair(name, v))
                        Next
                    Case "TEXTAREA"
                        pairs.Add(Pair(name, el.CurrentValue()))
                End Select
            Next
            Dim data As String = String.Join("&", pairs.ToArray())

            Dim action As String = CStr(getAttribute("action"))
            Dim target As String = Document.url
            Dim baseUri As Uri = Nothing
            Dim resolved As Uri = Nothing
            If Uri.TryCreate(Document.url, UriKind.Absolute, baseUri) AndAlso Not String.IsNullOrEmpty(action) AndAlso Uri.TryCreate(baseUri, action, resolved) Then
                target = resolved.ToString()
            ElseIf Not String.IsNullOrEmpty(action) Then
                target = action
            End If

            If String.Equals(CStr(getAttribute("method")), "get", StringComparison.OrdinalIgnoreCase) Then
                Document.Submit(target.Split("?"c)(0) & "?" & data, Nothing)
            Else
                Dim bytes As New List(Of Byte)(Encoding.UTF8.GetBytes(data))
                bytes.Add(0)
                Document.Submit(target, bytes.ToArray())
            End If
        End Sub

        Private Shared Function Pair(ByVal name As String, ByVal value As String) As String
            Return Encode(name) & "=" & Encode(If(value, ""))
        End Function

        Private Shared Function Encode(ByVal s As String) As String
            Return Uri.EscapeDataString(s).Replace("%20", "+")
        End Function
    End Class

    ''' <summary>Element collection returned by the stand-in document.</summary>
    Friend Class HTMLElementList
        Implements IHTMLElementCollection

        Private ReadOnly items As New ArrayList()

        Friend Sub Add(ByVal item As Object)
            items.Add(item)
        End Sub

        Public ReadOnly Property length As Integer Implements IHTMLElementCollection.length
            Get
                Return items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A connection point: Advise keeps the sink under a new cookie, Unadvise drops it. Sinks()
    ''' gives the sinks to call.
    ''' </summary>
    Public Class ConnectionPoint
        Implements UCOMIConnectionPoint

        Private ReadOnly _iid As Guid
        Private ReadOnly _container As UCOMIConnectionPointContainer
        Private ReadOnly _sinks As New Dictionary(Of Integer, Object)
        Private _next As Integer = 1

        Public Sub New(ByVal iid As Guid, ByVal container As UCOMIConnectionPointContainer)
            _iid = iid
            _container = container
        End Sub

        Public Function Sinks() As Object()
            SyncLock _sinks
                Return New List(Of Object)(_sinks.Values).ToArray()
            End SyncLock
        End Function

        Public Sub GetConnectionInterface(ByRef pIID As Guid) Implements UCOMIConnectionPoint.GetConnectionInterface
            pIID = _iid
        End Sub

        Public Sub GetConnectionPointContainer(ByRef ppCPC As UCOMIConnectionPointContainer) Implements UCOMIConnectionPoint.GetConnectionPointContainer
            ppCPC = _container
        End Sub

        Public Sub Advise(ByVal pUnkSink As Object, ByRef pdwCookie As Integer) Implements UCOMIConnectionPoint.Advise
            SyncLock _sinks
                pdwCookie = _next
                _next += 1
                _sinks(pdwCookie) = pUnkSink
            End SyncLock
        End Sub

        Public Sub Unadvise(ByVal dwCookie As Integer) Implements UCOMIConnectionPoint.Unadvise
            SyncLock _sinks
                _sinks.Remove(dwCookie)
            End SyncLock
        End Sub

        Public Sub EnumConnections(ByRef ppEnum As UCOMIEnumConnections) Implements UCOMIConnectionPoint.EnumConnections
            ppEnum = Nothing
        End Sub
    End Class

End Namespace
