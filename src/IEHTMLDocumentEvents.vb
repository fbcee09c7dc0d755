''' <summary>
''' Sink of a page's document events (BrowserListener.DocumentComplete advises one per page). When
''' the page becomes active, the Smart Panel follows its tab (handleFocused, which
''' BrowserListener.DocumentComplete compares with its own tab) and is hidden if the page has no
''' password field; the page's listener shows it again when its login form completes.
''' </summary>
Public Class IEHTMLDocumentEvents
    Implements mshtml.HTMLDocumentEvents2

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_doc As mshtml.HTMLDocument
    Private m_macroFile As String
    Private m_hwnd As IntPtr
    Private m_tabHandle As IntPtr

    Public Sub New(ByVal doc As Object, ByVal macroFile As String, ByVal hwnd As IntPtr, ByVal tabHandle As IntPtr)
        m_doc = CType(doc, mshtml.HTMLDocument)
        m_macroFile = macroFile
        m_hwnd = hwnd
        m_tabHandle = tabHandle
    End Sub

    Public Sub onactivate(ByVal pEvtObj As mshtml.IHTMLEventObj) Implements mshtml.HTMLDocumentEvents2.onactivate
        Try
            Dim panel As frmController = ShellWindowsListener.ToolBarController
            If panel Is Nothing Then Exit Sub
            panel.handleFocused = m_tabHandle
            If panel.Visible AndAlso Not HasPassword() Then panel.Hide()
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Function HasPassword() As Boolean
        For Each el As mshtml.IHTMLElement In m_doc.getElementsByTagName("INPUT")
            If CStr(el.getAttribute("type", 0)).ToUpper = "PASSWORD" Then Return True
        Next
        Return False
    End Function

End Class
