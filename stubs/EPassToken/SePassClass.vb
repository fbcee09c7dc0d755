' Stand-in for the Feitian ePass 1K token's COM class EPASSMDLibFull.SePassClass (Interop.EPASSMDLibFull.dll):
' only the members the program calls, behaving as if no token were attached.
Option Strict On
Option Explicit On

Imports System
Imports System.Runtime.InteropServices

Namespace EPASSMDLibFull

    ''' <summary>
    ''' No token is ever found: every device operation raises a COMException whose HRESULT ends
    ''' in &amp;H06 (FT_UNIT_NOT_FOUND, the code the caller reads from the low byte of Err.Number).
    ''' CloseDevice has nothing to close and does nothing.
    ''' </summary>
    Public Class SePassClass

        ''' <summary>HRESULT raised by every device operation: low byte 6 = no token found.</summary>
        Private Const E_UNIT_NOT_FOUND As Integer = &H80100006

        Public Sub New()
        End Sub

        Public Sub OpenDevice(ByVal flags As Integer, ByVal param As String)
            Throw NoToken()
        End Sub

        Public Sub CloseDevice()
        End Sub

        Public Sub VerifyPIN(ByVal flags As Integer, ByVal pin As String)
            Throw NoToken()
        End Sub

        Public Sub ChangeCode(ByVal flags As Integer, ByVal oldCode As String, ByVal newCode As String)
            Throw NoToken()
        End Sub

        Public Sub SetAccessInfo(ByVal propId As Integer, ByVal arg1 As Integer, ByVal arg2 As Integer,
                                 ByVal arg3 As Integer, ByVal arg4 As Integer)
            Throw NoToken()
        End Sub

        Public Function GetIntProperty(ByVal propId As Integer, ByVal arg1 As Integer, ByVal arg2 As Integer) As Integer
            Throw NoToken()
        End Function

        Private Shared Function NoToken() As COMException
            Return New COMException("ePass token not found.", E_UNIT_NOT_FOUND)
        End Function

    End Class

End Namespace
