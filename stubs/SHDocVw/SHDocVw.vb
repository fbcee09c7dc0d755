' Stand-in for Internet Explorer's SHDocVw interop assembly (Interop.SHDocVw), which is not
' available here; IE is a host program. Only the members this program uses. Nothing here talks
' to IE: InternetExplorerClass only stores values, and Navigate does nothing.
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

    Public Class InternetExplorerClass
        Implements InternetExplorer

        Public Property Visible As Boolean Implements IWebBrowserApp.Visible

        Public ReadOnly Property HWND As Integer Implements IWebBrowserApp.HWND
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Document As Object Implements IWebBrowserApp.Document
            Get
                Return Nothing
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String, Optional ByRef Flags As Object = Nothing, Optional ByRef TargetFrameName As Object = Nothing, Optional ByRef PostData As Object = Nothing, Optional ByRef Headers As Object = Nothing) Implements IWebBrowserApp.Navigate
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
