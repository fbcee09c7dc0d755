' Stand-in for the Windows Scripting Runtime's COM class Scripting.FileSystemObject (scrrun.dll),
' which Windows provides and this machine does not. It is compiled into Belleno.exe so that
' CreateObject("Scripting.FileSystemObject") finds it by its ProgId. Only what CMobile reads: the
' drive of a path and its serial number, here the device number of the mount that holds the path
' (from /proc/self/mountinfo).
Namespace Global.Scripting

    <System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")> _
    Public Class FileSystemObject

        ' The mount point that holds the path: the drive of the path.
        Public Function GetDriveName(ByVal path As String) As String
            Dim mount As String = Nothing
            Dim device As Integer
            CercaMount(path, mount, device)
            Return mount
        End Function

        Public Function GetDrive(ByVal driveSpec As String) As Drive
            Dim mount As String = Nothing
            Dim device As Integer
            CercaMount(driveSpec, mount, device)
            Return New Drive(mount IsNot Nothing, device)
        End Function

        ' The longest mount point of /proc/self/mountinfo that contains the path, and its device
        ' number (major:minor in the Linux dev_t encoding).
        Private Shared Sub CercaMount(ByVal path As String, ByRef mount As String, ByRef device As Integer)
            Dim full As String = System.IO.Path.GetFullPath(path.Replace("\", "/"))
            For Each riga As String In System.IO.File.ReadAllLines("/proc/self/mountinfo")
                Dim campi As String() = riga.Split(" "c)
                Dim punto As String = campi(4)
                If (full = punto OrElse full.StartsWith(punto.TrimEnd("/"c) & "/")) AndAlso (mount Is Nothing OrElse punto.Length > mount.Length) Then
                    Dim numeri As String() = campi(2).Split(":"c)
                    mount = punto
                    device = (CInt(numeri(0)) << 20) Or CInt(numeri(1))
                End If
            Next
        End Sub
    End Class

    Public Class Drive
        Private ReadOnly m_ready As Boolean
        Private ReadOnly m_serial As Integer

        Friend Sub New(ByVal ready As Boolean, ByVal serial As Integer)
            m_ready = ready
            m_serial = serial
        End Sub

        Public ReadOnly Property IsReady() As Boolean
            Get
                Return m_ready
            End Get
        End Property

        Public ReadOnly Property SerialNumber() As Integer
            Get
                Return m_serial
            End Get
        End Property
    End Class

End Namespace
