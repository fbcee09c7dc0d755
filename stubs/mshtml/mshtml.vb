' Stand-in for Internet Explorer's mshtml interop assembly (Microsoft.mshtml), which is not
' available here; IE is a host program. Only the members this program uses. Nothing here talks
' to IE: the classes only store values, and lookups return empty collections.
Imports System.Collections
Imports System.Runtime.InteropServices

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

    ''' <summary>Document events dispinterface; the program only reads its GUID.</summary>
    <Guid("3050F613-98B5-11CF-BB82-00AA00BDCE0B")>
    Public Interface HTMLDocumentEvents2
    End Interface

    ''' <summary>Event interface of the document; the program only casts to it.</summary>
    Public Interface HTMLDocumentEvents2_Event
    End Interface

    Public Class HTMLDocumentClass
        Implements HTMLDocument, IHTMLDocument2, HTMLDocumentEvents2_Event

        Private _forms As New HTMLElementList()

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
                Return _forms
            End Get
        End Property

        Public Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection Implements DispHTMLDocument.getElementsByTagName
            Return New HTMLElementList()
        End Function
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

    ''' <summary>The form element coclass interface; the program only holds and passes it.</summary>
    Public Interface HTMLFormElement
    End Interface

    Public Interface IHTMLFrameBase
        Property src As String
        Property name As String
    End Interface

    ''' <summary>Empty element collection returned by the stand-in document.</summary>
    Friend Class HTMLElementList
        Implements IHTMLElementCollection

        Private ReadOnly items As New ArrayList()

        Public ReadOnly Property length As Integer Implements IHTMLElementCollection.length
            Get
                Return items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

End Namespace
