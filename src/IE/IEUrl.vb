' Reads Internet Explorer state from its window handles. The URL is taken from the address bar's
' edit control, found by walking the window tree. The document ready state and the name and source
' of the focused frame come from the DOM that IEDom.IEDOMFromhWnd returns. Neither public method
' throws; failures come back as empty strings.
Imports System
Imports System.IntPtr
Imports Belleno.Win32
Imports Belleno.Win32.WindowsManagement
Imports log4net

Namespace IE
Public Class IEUrl
    Const WM_GETTEXTLENGTH As Integer = &HE
    Const WM_GETTEXT As Integer = &HD

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Sizes the buffer from WM_GETTEXTLENGTH plus one for the terminating null that WM_GETTEXT
    ''' writes, then cuts back to the reported length: for a 20-character address the buffer holds
    ''' 21 characters and the first 20 are kept and trimmed.
    ''' </summary>
    Private Shared Function GetText(ByVal hwnd As Integer) As String
        Dim Length As Integer, Result As String

        Length = SendMessage(hwnd, WM_GETTEXTLENGTH, 0, 0)

        Result = New String(" "c, Length + 1)
        SendMessage(hwnd, WM_GETTEXT, Result.Length, Result)

        Result = Result.Substring(0, Length)
        Return Result.Trim
    End Function

    Public Shared Function GetURL(ByVal hwnd As Integer) As String


        Dim hwndChild As Integer = 0

        If hwnd = 0 Then
            Return ""
        End If

        ' Each FindWindowEx returns the first child of the given class, so the text read at the
        ' end comes from the Edit control reached through WorkerW, ReBarWindow32, Address Band
        ' Root when present, ComboBoxEx32 and ComboBox.
        hwndChild = FindWindowEx(hwnd, 0, "WorkerW", Nothing)
        hwndChild = FindWindowEx(hwndChild, 0, "ReBarWindow32", Nothing)

        Dim topHandle As Integer = FindWindowEx(hwndChild, 0, "Address Band Root", Nothing)
        If topHandle = 0 Then
            hwndChild = FindWindowEx(hwndChild, 0, "ComboBoxEx32", Nothing)
            hwndChild = FindWindowEx(hwndChild, 0, "ComboBox", Nothing)
            hwndChild = FindWindowEx(hwndChild, 0, "Edit", Nothing)
        Else
            hwndChild = topHandle
            hwndChild = FindWindowEx(hwndChild, 0, "ComboBoxEx32", Nothing)
            hwndChild = FindWindowEx(hwndChild, 0, "ComboBox", Nothing)
            hwndChild = FindWindowEx(hwndChild, 0, "Edit", Nothing)
        End If
        Return GetText(hwndChild)

    End Function

    Public Shared Sub GetIEInfo(ByVal hwndIE As Integer, ByRef frameName As String, ByRef frameSrc As String, ByRef pageLoaded As String)

        Dim objDoc As mshtml.IHTMLDocument2
        Dim objFrameBase As mshtml.IHTMLFrameBase

        Dim hwndIEptr As New IntPtr(hwndIE)

        objDoc = IEDom.IEDOMFromhWnd(hwndIEptr)

        ' IEDOMFromhWnd gives Nothing when the window yields no document: an empty state.
        If objDoc Is Nothing Then
            pageLoaded = ""
            frameSrc = ""
            frameName = ""
            Exit Sub
        End If
        pageLoaded = objDoc.readyState

        Try
            ' The assignment casts the focused element to IHTMLFrameBase; when focus is not on a
            ' frame the cast fails, and both frame fields are set empty without logging.
            objFrameBase = objDoc.activeElement
            frameSrc = objFrameBase.src
            frameName = objFrameBase.name
        Catch ex1 As InvalidCastException
            frameSrc = ""
            frameName = ""
        Catch ex As Exception
            log.Error("#1# Catturata Eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            frameSrc = ""
            frameName = ""
        End Try


    End Sub

End Class
End Namespace
