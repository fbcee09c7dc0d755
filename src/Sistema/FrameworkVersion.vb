Imports Microsoft.Win32

Namespace Sistema
''' <summary>
''' The FrameworkVersion class inspects and returns details about the installed
''' .NET Framework.
''' </summary>
Public Class FrameworkVersion

    ''' <summary>
    ''' An enum of the known versions of the framework. A consumer can
    ''' use IsInstalled(), below, to make sure an appropriate version is
    ''' present before trying to use features only present in certain
    ''' versions of the framework.
    ''' </summary>
    Public Enum FrameworkVersions
        ''' <summary>
        ''' Members are numbered from 0. IsInstalled has no Case Else, so any value outside these
        ''' four returns False.
        ''' </summary>
        Fw11
        Fw20
        Fw30
        Fw35
    End Enum

    ''' <summary>
    ''' The constants below represent the root registry key and the
    ''' value within that key to look up to determine if a given version
    ''' of the framework is installed. These values are used by IsInstalled().
    ''' </summary>
    Private Const Netfx11RegKeyName As String = "Software\Microsoft\NET Framework Setup\NDP\v1.1.4322"
    Private Const Netfx20RegKeyName As String = "Software\Microsoft\NET Framework Setup\NDP\v2.0.50727"
    Private Const Netfx30RegKeyName As String = "Software\Microsoft\NET Framework Setup\NDP\v3.0\Setup"
    Private Const Netfx35RegKeyName As String = "Software\Microsoft\NET Framework Setup\NDP\v3.5"
    ''' <summary>
    ''' Versions 1.1, 2.0 and 3.5 keep the flag in "Install"; 3.0 keeps it in "InstallSuccess" under
    ''' its Setup subkey.
    ''' </summary>
    Private Const Netfx11PlusRegValueName As String = "Install"
    Private Const Netfx30PlusRegValueName As String = "InstallSuccess"


    ''' <summary>
    ''' Tests whether a specified version of the framework is installed.
    ''' </summary>
    ''' <param name="fvVersion">The version to test.</param>
    ''' <returns>Whether the specified versions of the framework are installed.</returns>
    Public Shared Function IsInstalled(ByVal fvVersion As FrameworkVersions) As Boolean
        ' Registry access errors and a non-numeric flag value, which makes CInt throw, both end in
        ' the Catch and report not installed.
        Try
            Select Case fvVersion
                Case FrameworkVersions.Fw11
                    Return IsInstalledFw11()

                Case FrameworkVersions.Fw20
                    Return IsInstalledFw20()

                Case FrameworkVersions.Fw30
                    Return IsInstalledFw30()

                Case FrameworkVersions.Fw35
                    Return IsInstalledFw35()
            End Select
        Catch e As Exception
            ' We might get an exception here depending on permissions.
            ' Just say we don't have the requested version of the
            ' framework installed.

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True whenever the HKLM key exists, even if the value does not; a missing value reads
    ''' as Nothing, which CInt turns into 0.
    ''' </summary>
    Private Shared Function GetRegistryValue(ByVal regKeyName As String, ByVal regKeyValue As String, ByRef regValue As Integer) As Boolean
        Dim key As RegistryKey
        key = Registry.LocalMachine.OpenSubKey(regKeyName)
        If key IsNot Nothing Then
            regValue = CInt(key.GetValue(regKeyValue))
            key = Nothing
            Return True
        End If
        Return False
    End Function

    Private Shared Function IsInstalledFw11() As Boolean
        Dim regValue As Integer = 0
        ' True only when the key exists and the flag is exactly 1. For example, a key with no
        ' Install value gives 0, and so False.
        Return If(GetRegistryValue(Netfx11RegKeyName, _
                                   Netfx11PlusRegValueName, _
                                   regValue), _
                                   regValue.Equals(1), _
                                   False)
    End Function

    Private Shared Function IsInstalledFw20() As Boolean
        Dim regValue As Integer = 0
        Return If(GetRegistryValue(Netfx20RegKeyName, _
                                   Netfx11PlusRegValueName, _
                                   regValue), _
                                   regValue.Equals(1), _
                                   False)
    End Function

    Private Shared Function IsInstalledFw30() As Boolean
        Dim regValue As Integer = 0
        Return If(GetRegistryValue(Netfx30RegKeyName, _
                                   Netfx30PlusRegValueName, _
                                   regValue), _
                                   regValue.Equals(1), _
                                   False)
    End Function

    Private Shared Function IsInstalledFw35() As Boolean
        Dim regValue As Integer = 0
        Return If(GetRegistryValue(Netfx35RegKeyName, _
                                   Netfx11PlusRegValueName, _
                                   regValue), _
                                   regValue.Equals(1), _
                                   False)
    End Function

End Class
End Namespace
