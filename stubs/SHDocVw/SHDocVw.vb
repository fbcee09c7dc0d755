' Stand-in for Internet Explorer's SHDocVw interop assembly (Interop.SHDocVw), which is not
' available here; IE is a host program. Only the members this program uses. Nothing here talks
' to IE and nothing is opened: InternetExplorerClass records the addresses it is sent to and
' raises the browser events for pages whose HTML it is given (see the class); ShellWindowsClass
' lists the browser windows created in this process.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace SHDocVw

    Public Interface IWebBrowserApp
        Property Visible As Boolean
        ReadOnly Property HWND As Integer
        ReadOnly Property Document As Object
        Sub Navigate(ByVal URL As String, Optional ByRef Flags As Object = Nothing, Optional ByRef TargetFrameName As Object = Nothing, Optional ByRef PostData As Object = Nothing, Optional ByRef Headers As Object = Nothing)
    End Interface

    <Guid("D30C1661-CDAF-11D0-8A3E-00C04FC9E26E")>
    Public Interface IWebBrowser2
        Inherits IWebBrowserApp
    End Interface

    ''' <summary>The WebBrowser control coclass interface.</summary>
    Public Interface WebBrowser
        Inherits IWebBrowser2
    End Interface

    ''' <summary>The Internet Explorer application coclass interface.</summary>
    Public Interface InternetExplorer
        Inherits IWebBrowser2
    End Interface

    ''' <summary>
    ''' A browser window. It registers itself in ShellWindowsClass when created and leaves it on
    ''' Quit. Navigate records the address (Addresses: that is where ApriBrowser's pages end,
    ''' nothing is opened) and raises BeforeNavigate2, NavigateComplete2 and DocumentComplete to
    ''' the sinks advised on its DWebBrowserEvents2 connection point. The document is built from
    ''' the page's HTML: Pages(address) if given, else the file of a file address, else an empty
    ''' page. A form's submit() navigates this browser with the form's post data. HWND is 0: there
    ''' is no window.
    ''' </summary>
    Public Class InternetExplorerClass
        ' WebBrowser too: in IE both coclass interfaces are IWebBrowser2, and BeforeNavigate2's
        ' pDisp is cast to WebBrowser.
        Implements InternetExplorer, WebBrowser, UCOMIConnectionPointContainer

        ''' <summary>Pages served by address (the HTML a navigation to it loads).</summary>
        Public Shared ReadOnly Pages As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Every address navigated to, in order.</summary>
        Public Shared ReadOnly Addresses As New List(Of String)

        Private ReadOnly _events As mshtml.ConnectionPoint
        Private _document As mshtml.HTMLDocumentClass

        Public Sub New()
            _events = New mshtml.ConnectionPoint(GetType(DWebBrowserEvents2).GUID, Me)
            ShellWindowsClass.Register(Me)
        End Sub

        Public Property Visible As Boolean Implements IWebBrowserApp.Visible

        Public ReadOnly Property HWND As Integer Implements IWebBrowserApp.HWND
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Document As Object Implements IWebBrowserApp.Document
            Get
                Return _document
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String, Optional ByRef Flags As Object = Nothing, Optional ByRef TargetFrameName As Object = Nothing, Optional ByRef PostData As Object = Nothing, Optional ByRef Headers As Object = Nothing) Implements IWebBrowserApp.Navigate
            SyncLock Addresses
                Addresses.Add(URL)
            End SyncLock
            Dim cancel As Boolean = False
            Dim address As Object = URL
            For Each sink As DWebBrowserEvents2 In _events.Sinks()
                sink.BeforeNavigate2(Me, address, Flags, TargetFrameName, PostData, Headers, cancel)
                If cancel Then Exit Sub
            Next

            If Not _document Is Nothing Then RemoveHandler _document.Submitting, AddressOf Submitting
            _document = New mshtml.HTMLDocumentClass(PageOf(URL), URL)
            AddHandler _document.Submitting, AddressOf Submitting

            For Each sink As DWebBrowserEvents2 In _events.Sinks()
                sink.NavigateComplete2(Me, address)
            Next
            For Each sink As DWebBrowserEvents2 In _events.Sinks()
                sink.DocumentComplete(Me, address)
            Next
        End Sub

        ''' <summary>Closes the window: OnQuit to the sinks, then out of ShellWindowsClass.</summary>
        Public Sub Quit()
            For Each sink As DWebBrowserEvents2 In _events.Sinks()
                sink.OnQuit()
            Next
            ShellWindowsClass.Revoke(Me)
        End Sub

        Private Sub Submitting(ByVal action As String, ByVal postData As Byte())
            If postData Is Nothing Then
                Navigate(action)
            Else
                Navigate(action, Nothing, Nothing, postData, Nothing)
            End If
        End Sub

        Private Shared Function PageOf(ByVal url As String) As String
            Dim html As String = Nothing
            SyncLock Pages
                If Pages.TryGetValue(url, html) Then Return html
            End SyncLock
            Dim u As Uri = Nothing
            If Uri.TryCreate(url, UriKind.Absolute, u) AndAlso u.IsFile AndAlso IO.File.Exists(u.LocalPath) Then Return IO.File.ReadAllText(u.LocalPath)
            Return ""
        End Function

        Public Sub FindConnectionPoint(ByRef riid As Guid, ByRef ppCP As UCOMIConnectionPoint) Implements UCOMIConnectionPointContainer.FindConnectionPoint
            If riid = GetType(DWebBrowserEvents2).GUID Then
                ppCP = _events
            Else
                ppCP = Nothing
            End If
        End Sub

        Public Sub EnumConnectionPoints(ByRef ppEnum As UCOMIEnumConnectionPoints) Implements UCOMIConnectionPointContainer.EnumConnectionPoints
            ppEnum = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' The open browser windows (IE's ShellWindows): enumerating gives them, and every instance
    ''' raises WindowRegistered / WindowRevoked when a window opens or quits.
    ''' </summary>
    Public Class ShellWindowsClass
        Implements IEnumerable

        Private Shared ReadOnly _windows As New Dictionary(Of Integer, InternetExplorerClass)
        Private Shared ReadOnly _instances As New List(Of ShellWindowsClass)
        Private Shared _nextCookie As Integer = 1

        Public Event WindowRegistered(ByVal lCookie As Integer)
        Public Event WindowRevoked(ByVal lCookie As Integer)

        Public Sub New()
            SyncLock _windows
                _instances.Add(Me)
            End SyncLock
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                SyncLock _windows
                    Return _windows.Count
                End SyncLock
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            SyncLock _windows
                Return New List(Of InternetExplorerClass)(_windows.Values).GetEnumerator()
            End SyncLock
        End Function

        Friend Shared Sub Register(ByVal ie As InternetExplorerClass)
            Dim cookie As Integer
            Dim listeners As ShellWindowsClass()
            SyncLock _windows
                cookie = _nextCookie
                _nextCookie += 1
                _windows(cookie) = ie
                listeners = _instances.ToArray()
            End SyncLock
            For Each sw As ShellWindowsClass In listeners
                sw.Raise(True, cookie)
            Next
        End Sub

        Friend Shared Sub Revoke(ByVal ie As InternetExplorerClass)
            Dim cookie As Integer = 0
            Dim listeners As ShellWindowsClass()
            SyncLock _windows
                For Each kv As KeyValuePair(Of Integer, InternetExplorerClass) In _windows
                    If kv.Value Is ie Then cookie = kv.Key
                Next
                If cookie = 0 Then Exit Sub
                _windows.Remove(cookie)
                listeners = _instances.ToArray()
            End SyncLock
            For Each sw As ShellWindowsClass In listeners
                sw.Raise(False, cookie)
            Next
        End Sub

        Private Sub Raise(ByVal registered As Boolean, ByVal cookie As Integer)
            If registered Then
                RaiseEvent WindowRegistered(cookie)
            Else
                RaiseEvent WindowRevoked(cookie)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Browser events dispinterface, with the members BrowserListener implements. Its GUID is the
    ''' one the program asks the browser's connection point container for.
    ''' </summary>
    <Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D")>
    Public Interface DWebBrowserEvents2
        Sub NavigateComplete2(ByVal pDisp As Object, ByRef URL As Object)
        Sub DocumentComplete(ByVal pDisp As Object, ByRef URL As Object)
        Sub BeforeNavigate2(ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean)
        Sub OnQuit()
        Sub CommandStateChange(ByVal Command As Integer, ByVal Enable As Boolean)
        Sub ProgressChange(ByVal Progress As Integer, ByVal ProgressMax As Integer)
        Sub StatusTextChange(ByVal Text As String)
        Sub DownloadBegin()
        Sub NewWindow2(ByRef ppDisp As Object, ByRef Cancel As Boolean)
        Sub TitleChange(ByVal Text As String)
        Sub DownloadComplete()
        Sub PropertyChange(ByVal szProperty As String)
        Sub OnMenuBar(ByVal MenuBar As Boolean)
        Sub OnToolBar(ByVal ToolBar As Boolean)
        Sub OnVisible(ByVal Visible As Boolean)
        Sub OnStatusBar(ByVal StatusBar As Boolean)
        Sub OnTheaterMode(ByVal TheaterMode As Boolean)
        Sub OnFullScreen(ByVal FullScreen As Boolean)
        Sub ClientToHostWindow(ByRef CX As Integer, ByRef CY As Integer)
        Sub FileDownload(ByVal ActiveDocument As Boolean, ByRef Cancel As Boolean)
        Sub NavigateError(ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)
        Sub NewWindow3(ByRef ppDisp As Object, ByRef Cancel As Boolean, ByVal dwFlags As UInteger, ByVal bstrUrlContext As String, ByVal bstrUrl As String)
        Sub PrintTemplateInstantiation(ByVal pDisp As Object)
        Sub PrintTemplateTeardown(ByVal pDisp As Object)
        Sub PrivacyImpactedStateChange(ByVal bImpacted As Boolean)
        Sub SetPhishingFilterStatus(ByVal PhishingFilterStatus As Integer)
        Sub SetSecureLockIcon(ByVal SecureLockIcon As Integer)
        Sub UpdatePageStatus(ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)
        Sub WindowClosing(ByVal IsChildWindow As Boolean, ByRef Cancel As Boolean)
        Sub WindowSetHeight(ByVal Height As Integer)
        Sub WindowSetLeft(ByVal Left As Integer)
        Sub WindowSetResizable(ByVal Resizable As Boolean)
        Sub WindowSetTop(ByVal Top As Integer)
        Sub WindowSetWidth(ByVal Width As Integer)
        Sub WindowStateChanged(ByVal dwWindowStateFlags As UInteger, ByVal dwValidFlagsMask As UInteger)
    End Interface

End Namespace
