Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class HelpTests

    ''' <summary>
    ''' The agent as the start creates it, past the licence, with the branding the start loads.
    ''' </summary>
    Private Shared Function NewAgent() As CBelleno
        GetType(main).GetMethod("LoadVersionResource", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        main.strApplicationVersion = APPLICATION_VERSION
        Return AgentHost.NewAgent()
    End Function

    ' The Help submenu is a plain field of the agent, its items are WithEvents properties.
    Private Shared Function HelpMenu(ByVal agent As CBelleno) As MenuItem
        Return CType(GetType(CBelleno).GetField("m_mnuHelp", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(agent), MenuItem)
    End Function

    <Fact>
    Public Sub TheHelpMenuShowsTheItemsWhoseFilesExist()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent()
            Try
                ' The quick guide and the news are shipped in Manuals, the intro program is not.
                Assert.True(AgentHost.MenuItem(agent, "m_mnuGuida").Visible)
                Assert.True(AgentHost.MenuItem(agent, "m_mnuDisplayNews").Visible)
                Assert.False(AgentHost.MenuItem(agent, "m_mnuDisplayIntro").Visible)
                Assert.Same(HelpMenu(agent), AgentHost.MenuItem(agent, "m_mnuGuida").Parent)
            Finally
                StopAgent(agent)
            End Try
        End Using
        ' Every language the program offers finds its own files.
        For Each lingua As String In CLocalizzazione.GetLanguages()
            main.configMnk.CurrentLanguage = lingua
            Assert.True(File.Exists(Help.RecuperaNomeFileAiuto(Help.TIPO_AIUTO.GUIDA_RAPIDA)), lingua)
            Assert.True(File.Exists(Help.RecuperaNomeFileAiuto(Help.TIPO_AIUTO.NOVITA)), lingua)
        Next
    End Sub

    <Fact>
    Public Sub InfoAndSupportOpenTheirWindows()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent()
            Try
                Dim title As String = Nothing
                Dim logo As Drawing.Image = Nothing
                answer.CustomFor = GetType(frmAbout)
                answer.Custom = Function(f As Form)
                                    Dim about As frmAbout = CType(f, frmAbout)
                                    title = about.lblTitle.Text
                                    logo = about.picLogo.Image
                                    about.btnOk.PerformClick()
                                    Return True
                                End Function
                AgentHost.MenuItem(agent, "m_mnuInfo").PerformClick()
                Assert.Equal("Belleno versione " & APPLICATION_VERSION, title)
                Assert.Same(main.imgLogoAbout, logo)
                Assert.NotNull(logo)

                Dim support As String = Nothing
                answer.CustomFor = GetType(frmHelp)
                answer.Custom = Function(f As Form)
                                    support = f.Text
                                    f.Close()
                                    Return True
                                End Function
                AgentHost.MenuItem(agent, "m_mnuSupport").PerformClick()
                Assert.Equal(main.frm_Agent_mnu_Support, support)
                Assert.True(HelpMenu(agent).Enabled)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewFeaturesAreShownAtStartUntilAccepted()
        main.configMnk = New CConfig(Path.Combine(NewFolder(), "config.dat"))
        main.configMnk.CurrentLanguage = "english"
        CLocalizzazione.LoadLanguage("english", False)
        main.mnkCertificato = New Belleno.Security.Certificato()
        Dim manuals As String = Path.Combine(Application.StartupPath, "Manuals")
        Dim newFeats As String = Path.Combine(manuals, "NewFeats_en.txt")
        Dim oldFeats As String = Path.Combine(manuals, "OldFeats_en.txt")
        File.WriteAllText(newFeats, "Version 2.1" & vbCrLf & "Faster login" & vbCrLf & vbCrLf & "New help menu" & vbCrLf & "Enjoy" & vbCrLf)
        Try
            Dim seen As New List(Of String)
            Dim accept As Boolean = False
            Using answer As New DialogAnswerer()
                answer.CustomFor = GetType(frmNewFeatures)
                answer.Custom = Function(f As Form)
                                    Dim frm As frmNewFeatures = CType(f, frmNewFeatures)
                                    seen.Add(frm.Text & "|" & frm.lblTitle.Text & "|" & frm.txtBody.Text & "|" & frm.lblFooter.Text)
                                    frm.chkVisualizza.Checked = accept
                                    frm.btnOk.PerformClick()
                                    Return True
                                End Function
                ' Closed without "do not show again": the features come back at the next start.
                StartUp.CompleteUpdate()
                Assert.True(File.Exists(newFeats))
                Assert.False(File.Exists(oldFeats))
                accept = True
                StartUp.CompleteUpdate()
            End Using
            Assert.Equal(2, seen.Count)
            Assert.Equal(main.frm_NewFeatures_Title & "|Version 2.1|" & vbCrLf & "Faster login" & vbCrLf & vbCrLf & "New help menu" & vbCrLf & "|Enjoy", seen(0))
            Assert.False(File.Exists(newFeats))
            Assert.True(File.ReadAllText(oldFeats).StartsWith("Version 2.1"))
        Finally
            File.Delete(newFeats)
            File.Delete(oldFeats)
        End Try
    End Sub

End Class
