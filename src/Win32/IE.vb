Imports System.Runtime.InteropServices

Namespace Win32
Class IE
    ''' <summary>
    ''' This converts a window's LRESULT into the interface named by riid and returns an HRESULT,
    ''' where zero means success.
    ''' </summary>
    <DllImport("oleacc.dll")> _
    Public Shared Function ObjectFromLresult(ByVal lResult As Integer, ByRef riid As Guid, ByVal wParam As Integer, ByRef ppvObject As mshtml.IHTMLDocument) As Integer
    End Function
End Class
End Namespace
