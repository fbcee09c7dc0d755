Imports System.IO

''' <summary>
''' Runs the program's own start in this process, for the tests that watch how it ends (the agent
''' ends its process through main.CloseMnk): mono Belleno.Tests.exe, with HARNESS_SERVER the stand-in
''' server's address and HARNESS_SCENARIO start or close (not arguments: the start reads those).
''' "start" is the start as Main does it; "close" begins past the licence (main.mnkCertificato set
''' before the agent is created) and then clicks the tray menu's Close.
''' </summary>
Namespace HarnessProgram
Module Harness

    Function Main() As Integer
        Dim server As String = Environment.GetEnvironmentVariable("HARNESS_SERVER")
        For Each p As System.Configuration.SettingsProperty In Global.Belleno.My.MySettings.Default.Properties
            Global.Belleno.My.MySettings.Default(p.Name) = server
        Next
        Dim answer As New DialogAnswerer()
        answer.Licence = "AB123-CD456"
        answer.Email = "mario@example.com"
        answer.Pin = "2468"
        answer.NewPin = "2468"
        If Environment.GetEnvironmentVariable("HARNESS_SCENARIO") = "close" Then
            Global.Belleno.main.mnkCertificato = New Belleno.Security.Certificato()
            Dim timer As New Timer()
            timer.Interval = 3000
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       AgentHost.MenuItem(AgentHost.RunningAgent(), "m_mnuClose").PerformClick()
                                   End Sub
            timer.Start()
        End If
        Global.Belleno.main.Main()
        Return 99
    End Function

End Module
End Namespace
