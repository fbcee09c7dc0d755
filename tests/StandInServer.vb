Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Runs stubs/WebServices (built beside the tests) on a free port of 127.0.0.1 and points the
''' program's service addresses at it for the test's life. Received tells whether the server
''' logged an operation.
''' </summary>
Public Class StandInServer
    Implements IDisposable

    Private ReadOnly m_process As Process
    Private ReadOnly m_log As New List(Of String)
    Public ReadOnly UpdatesFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Public ReadOnly Address As String

    Public Sub New()
        Directory.CreateDirectory(UpdatesFolder)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Application.StartupPath, "WebServices.exe") & """ " & port & " """ & UpdatesFolder & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        m_process = Process.Start(info)
        AddHandler m_process.OutputDataReceived, Sub(sender As Object, e As DataReceivedEventArgs)
                                                     SyncLock m_log
                                                         m_log.Add(e.Data)
                                                     End SyncLock
                                                 End Sub
        m_process.BeginOutputReadLine()
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Address = "http://127.0.0.1:" & port & "/"
        For Each p As System.Configuration.SettingsProperty In Global.Belleno.My.MySettings.Default.Properties
            Global.Belleno.My.MySettings.Default(p.Name) = Address & p.Name
        Next
    End Sub

    Public Function Received(ByVal operation As String) As Boolean
        Threading.Thread.Sleep(200)
        SyncLock m_log
            Return m_log.Exists(Function(l) l IsNot Nothing AndAlso l.Contains(operation))
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_process.HasExited Then m_process.Kill()
        m_process.WaitForExit()
    End Sub
End Class
