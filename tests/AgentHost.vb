Imports System.IO
Imports System.Reflection

''' <summary>
''' The agent as the start creates it, for the tests that drive it: past the licence (a test may
''' set main.mnkCertificato before New CBelleno), with its settings and macros in a new folder.
''' </summary>
Module AgentHost

    Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Function NewAgent(Optional ByVal dir As String = Nothing) As CBelleno
        If dir Is Nothing Then dir = NewFolder()
        main.configMnk = New CConfig(Path.Combine(dir, "config.dat"))
        CLocalizzazione.LoadLanguage("italian", False)
        main.macroFilePath = dir & "\"
        main.myCPin = Nothing
        main.myToken = Nothing
        main.mnkCertificato = New Belleno.Security.Certificato()
        main.mnkIcon = New NotifyIcon()
        Return New CBelleno(main.mnkIcon)
    End Function

    ' Stops what the start started, without ending the process as CloseMe does.
    Sub StopAgent(ByVal agent As CBelleno)
        GetType(CBelleno).GetMethod("SetStatus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(agent, New Object() {False})
        CType(Member(agent, "m_timerLiveUpdate"), Timer).Stop()
        agent.Dispose()
        main.mnkIcon.Dispose()
    End Sub

    ' A private member of the agent (its WithEvents fields are properties).
    Function Member(ByVal agent As CBelleno, ByVal name As String) As Object
        Return GetType(CBelleno).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(agent, Nothing)
    End Function

    Function MenuItem(ByVal agent As CBelleno, ByVal name As String) As MenuItem
        Return CType(Member(agent, name), MenuItem)
    End Function

    Function RunningAgent() As CBelleno
        For Each f As Form In Application.OpenForms
            If TypeOf f Is CBelleno Then Return CType(f, CBelleno)
        Next
        Return Nothing
    End Function

End Module
