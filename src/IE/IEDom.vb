Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IntPtr
Imports Belleno.Win32
Imports Belleno.Win32.WindowsManagement
Imports log4net


Namespace IE
''' <summary>
''' Finds the page document of a running Internet Explorer window by asking its "Internet
''' Explorer_Server" child window for it.
''' </summary>
Public Class IEDom

    '-----------------------------------------------------------
    ' Constants that can be used with SendMessageTimeout
    '-----------------------------------------------------------
    Private Const SMTO_ABORTIFHUNG As Integer = &H2

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    '----------------------------------------------------------------------------------
    ' Purpose : Given the HWND of the IE Window, this function returns the
    '           IHTMLDocument of the document currently displayed in Internet Explorer
    'Status :   OK
    Public Shared Function IEDOMFromhWnd(ByVal hWnd As IntPtr) As mshtml.IHTMLDocument

        Dim IEServerHandle As IntPtr      ' hWnd of Internet Explorer_Server (the actual IE window handle)
        Dim msg As UInt32                 ' id of the message to use with SendMessageTimeout
        Dim res As Integer                ' return value of SendMessageTimeout

        Dim hr As Integer
        Dim doc As mshtml.IHTMLDocument = Nothing

        ' Interface ID of IHTMLDocument, the interface ObjectFromLresult is asked to return.
        Dim IIDIHTMLDocument As New Guid("626FC520-A41E-11CF-A731-00A0C9082637")

        Try
            '-------------------------------------------------------------------------------------
            'Given a HWND of the Internet Explorer window, we search for the Internt Explorer_Server
            'window handle (which is the actual Inernet Explorer Window).
            'Then we send the WM_HTML_GETOBJECT message to the Internet Explorer_Server window.
            '-------------------------------------------------------------------------------------
            If Not hWnd.Equals(IntPtr.Zero) Then
                ' A handle that already belongs to the server window is used as is, without
                ' searching its children.
                If Not IsIEServerWindow(hWnd) Then
                    EnumChildWindows(hWnd, AddressOf EnumChild, hWnd)
                End If

                If Not hWnd.Equals(IntPtr.Zero) Then
                    ' Registered messages have no fixed ID, so it is looked up by name each time.
                    msg = RegisterWindowMessage("WM_HTML_GETOBJECT")
                    ' ABORTIFHUNG makes the call return at once if the window is hung, and
                    ' otherwise waits at most 1000 ms, so a frozen browser cannot block the
                    ' caller.
                    SendMessageTimeout(hWnd, msg, 0, 0, SMTO_ABORTIFHUNG, 1000, res)

                    ' A result of zero means no object came back, and the method returns Nothing.
                    If Not res = 0 Then
                        hr = Win32.IE.ObjectFromLresult(res, IIDIHTMLDocument, 0, doc)
                        If Not hr = 0 Then
                            ' A failing HRESULT is raised so it reaches the log below, and the
                            ' method still returns Nothing.
                            Throw New COMException(hr)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every failure is logged and not rethrown, so callers must check for Nothing.
            log.Error("#1# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        End Try

        Return doc
    End Function


    '----------------------------------------------------------------------------------
    ' Purpose:  Gets the Internet Explorer_Server window handle from a Internet Explore window.
    '           Windows 2000 and Windows XP: "Internet Explorer_Server" is a child of ShellDocView.
    '           Windows 2003 and Windows Vista: "Internet Explorer_Server" is a child of
    '           Symbol.
    Public Shared Function GetIEServerHadle(ByVal IEhandle As IntPtr) As IntPtr

        If Not IEhandle.Equals(IntPtr.Zero) Then
            If Not IsIEServerWindow(IEhandle) Then
                EnumChildWindows(IEhandle, AddressOf EnumChild, IEhandle)
            End If
        End If

        Return IEhandle

    End Function

    '--------------------------------------------------------------------------------
    ' Purpose : Callback function passed to EnumChildWindows. It checks the class name
    '           of the child window and if the window is the Internet Explorer server
    '           it stores the window handle to the passed in structure
    Private Shared Function EnumChild(ByVal hWnd As IntPtr, ByRef lParam As IntPtr) As Integer

        ' Returning 0 (the default when a Function ends without Return) stops EnumChildWindows at
        ' the first server window found, and returning 1 keeps the search going.
        If IsIEServerWindow(hWnd) Then
            lParam = hWnd
        Else
            Return 1
        End If

    End Function

    '--------------------------------------------------------------------------------
    ' Purpose : Returns true if the window is an Internet Explorer server window
    Private Shared Function IsIEServerWindow(ByVal hWnd As IntPtr) As Boolean
        Dim buffer As New System.Text.StringBuilder(100)
        Dim result As Integer

        result = GetClassName(hWnd, buffer, buffer.Capacity)

        ' CompareMethod.Text makes the class name match regardless of case.
        Return (StrComp(buffer.ToString(), "Internet Explorer_Server", _
            CompareMethod.Text) = 0)

    End Function
End Class
End Namespace
