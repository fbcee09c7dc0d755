' Stand-in for the Feitian ePass 1K token's COM class EPASSMDLibFull.SePassClass (Interop.EPASSMDLibFull.dll):
' only the members the program calls, modelling one token whose state is kept in a small text file.
'
' The token is plugged in while the file named by the environment variable BELLENO_EPASS_TOKEN exists;
' with the variable unset or the file missing there is no token. The file holds one key=value a line:
'   pin=12345678       the user PIN                                    (missing: 12345678)
'   retries=10         wrong PINs still allowed; 0 means the PIN is locked  (missing: maxretries)
'   maxretries=10      what retries goes back to after a correct PIN   (missing: 10)
'   access=1,1,10,10   the last four arguments of the latest SetAccessInfo, written by it, for reference
' Spaces around keys and values are ignored; other lines are ignored and dropped when the file is rewritten.
' Every change is written back to the file at once. To plug in a token by hand:
'   printf 'pin=12345678\nretries=10\nmaxretries=10\n' > /tmp/token
'   export BELLENO_EPASS_TOKEN=/tmp/token
' (an empty file is a fresh token: PIN 12345678, 10 retries out of 10). Delete the file to unplug it.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices

Namespace EPASSMDLibFull

    ''' <summary>
    ''' Errors are COMExceptions whose HRESULT ends in the token's code, which the caller reads from
    ''' the low byte of Err.Number: &amp;H06 no token (FT_UNIT_NOT_FOUND, also for any operation on a
    ''' device that is not open), &amp;H04 wrong or locked PIN (FT_ACCESS_DENIED), and E_FAIL (&amp;H05,
    ''' not a code the caller knows) for arguments this model does not handle or an unreadable file.
    ''' Only the user PIN is modelled; OpenDevice's arguments are ignored.
    ''' </summary>
    Public Class SePassClass

        Private Const E_ACCESS_DENIED As Integer = &H80100004
        Private Const E_UNIT_NOT_FOUND As Integer = &H80100006
        Private Const E_FAIL As Integer = &H80004005

        Private Const ENV_TOKEN_FILE As String = "BELLENO_EPASS_TOKEN"
        Private Const DEFAULT_PIN As String = "12345678"
        Private Const DEFAULT_MAX_RETRIES As Integer = 10

        Private Const PROP_ACCESSINFO As Integer = 3
        Private Const PROP_ACCESS_PINCOUNTER As Integer = 2
        Private Const USER_PIN As Integer = 0

        Private m_isOpen As Boolean = False

        ' Token state, read again from the file by every operation.
        Private m_pin As String
        Private m_retries As Integer
        Private m_maxRetries As Integer
        Private m_access As String

        Public Sub New()
        End Sub

        Public Sub OpenDevice(ByVal flags As Integer, ByVal param As String)
            If Not IsPresent() Then Throw NoToken()
            m_isOpen = True
        End Sub

        Public Sub CloseDevice()
            m_isOpen = False
        End Sub

        ''' <summary>Right PIN: the counter goes back to its maximum. Wrong PIN: one retry less.</summary>
        Public Sub VerifyPIN(ByVal flags As Integer, ByVal pin As String)
            LoadState()
            If flags <> USER_PIN Then Throw Failure()
            CheckPin(pin)
            SaveState()
        End Sub

        ''' <summary>Checks oldCode as VerifyPIN does, then stores newCode.</summary>
        Public Sub ChangeCode(ByVal flags As Integer, ByVal oldCode As String, ByVal newCode As String)
            LoadState()
            If flags <> USER_PIN OrElse String.IsNullOrEmpty(newCode) OrElse
               newCode.Trim() <> newCode OrElse newCode.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                Throw Failure()
            End If
            CheckPin(oldCode)
            m_pin = newCode
            SaveState()
        End Sub

        ''' <summary>
        ''' The caller passes (EPAS_PROP_ACCESSINFO, EPAS_ACCESS_USER, EPAS_ACCESS_USER, 10, 10); arg3 is
        ''' taken as the user PIN's maximum retries (1..127, the caller reads the counter as an SByte).
        ''' All four values are kept in the access line.
        ''' </summary>
        Public Sub SetAccessInfo(ByVal propId As Integer, ByVal arg1 As Integer, ByVal arg2 As Integer,
                                 ByVal arg3 As Integer, ByVal arg4 As Integer)
            LoadState()
            If propId <> PROP_ACCESSINFO OrElse arg3 < 1 OrElse arg3 > 127 Then Throw Failure()
            m_maxRetries = arg3
            m_retries = Math.Min(m_retries, m_maxRetries)
            m_access = String.Join(",", arg1, arg2, arg3, arg4)
            SaveState()
        End Sub

        ''' <summary>Only (EPAS_PROP_ACCESSINFO, SEPAS_PROP_ACCESS_PINCOUNTER, EPAS_VERIFY_USER_PIN): the retries left.</summary>
        Public Function GetIntProperty(ByVal propId As Integer, ByVal arg1 As Integer, ByVal arg2 As Integer) As Integer
            LoadState()
            If propId <> PROP_ACCESSINFO OrElse arg1 <> PROP_ACCESS_PINCOUNTER OrElse arg2 <> USER_PIN Then Throw Failure()
            Return m_retries
        End Function

        ''' <summary>A locked PIN (no retries left) is refused without being compared.</summary>
        Private Sub CheckPin(ByVal pin As String)
            If m_retries <= 0 Then Throw AccessDenied()
            If Not String.Equals(pin, m_pin, StringComparison.Ordinal) Then
                m_retries -= 1
                SaveState()
                Throw AccessDenied()
            End If
            m_retries = m_maxRetries
        End Sub

        Private Shared Function StatePath() As String
            Return Environment.GetEnvironmentVariable(ENV_TOKEN_FILE)
        End Function

        Private Shared Function IsPresent() As Boolean
            Dim path As String = StatePath()
            Return Not String.IsNullOrEmpty(path) AndAlso File.Exists(path)
        End Function

        Private Sub LoadState()
            If Not m_isOpen OrElse Not IsPresent() Then Throw NoToken()

            Dim lines() As String
            Try
                lines = File.ReadAllLines(StatePath())
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                If IsPresent() Then Throw Failure()
                Throw NoToken()
            End Try

            m_pin = DEFAULT_PIN
            m_maxRetries = DEFAULT_MAX_RETRIES
            m_access = ""
            Dim retries As String = Nothing
            For Each line As String In lines
                Dim eq As Integer = line.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim value As String = line.Substring(eq + 1).Trim()
                Select Case line.Substring(0, eq).Trim().ToLowerInvariant()
                    Case "pin" : m_pin = value
                    Case "retries" : retries = value
                    Case "maxretries" : If Not Integer.TryParse(value, m_maxRetries) Then Throw Failure()
                    Case "access" : m_access = value
                End Select
            Next
            m_retries = m_maxRetries
            If retries IsNot Nothing AndAlso Not Integer.TryParse(retries, m_retries) Then Throw Failure()
        End Sub

        Private Sub SaveState()
            Dim lines As New List(Of String)
            lines.Add("pin=" & m_pin)
            lines.Add("retries=" & m_retries.ToString())
            lines.Add("maxretries=" & m_maxRetries.ToString())
            If m_access <> "" Then lines.Add("access=" & m_access)
            If Not IsPresent() Then Throw NoToken()
            Try
                File.WriteAllLines(StatePath(), lines)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Throw Failure()
            End Try
        End Sub

        Private Shared Function NoToken() As COMException
            Return New COMException("ePass token not found.", E_UNIT_NOT_FOUND)
        End Function

        Private Shared Function AccessDenied() As COMException
            Return New COMException("ePass token: wrong or locked PIN.", E_ACCESS_DENIED)
        End Function

        Private Shared Function Failure() As COMException
            Return New COMException("ePass token: operation failed.", E_FAIL)
        End Function

    End Class

End Namespace
