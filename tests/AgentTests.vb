Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit

Public Class AgentTests

    Private Shared Function RunHarness(ByVal server As String, ByVal scenario As String) As Integer
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Application.StartupPath, "Belleno.Tests.exe") & """")
        info.UseShellExecute = False
        info.EnvironmentVariables("HARNESS_SERVER") = server
        info.EnvironmentVariables("HARNESS_SCENARIO") = scenario
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(info)
            Assert.True(p.WaitForExit(120000), "the agent did not end")
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub StartWithoutCertificateEndsOnTheActivationRefusal()
        Using server As New StandInServer()
            Assert.Equal(255, RunHarness(server.Address, "start"))
            Assert.True(server.Received("Rilascia"))
        End Using
    End Sub

    <Fact>
    Public Sub CloseEndsTheAgentWithExitCodeZero()
        Using server As New StandInServer()
            Assert.Equal(0, RunHarness(server.Address, "close"))
        End Using
    End Sub

    <Fact>
    Public Sub StartPastTheLicenceBuildsTheTrayAgent()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(dir)
            Try
                Assert.Equal("change", answer.Seen(0))
                Assert.Equal("2468", main.myCPin.PIN)
                Assert.True(Directory.Exists(dir & "\"))
                Assert.NotNull(main.macros)
                Assert.NotNull(main.urlHideList)
                Assert.NotNull(main.ShellWindowsHandler)
                Assert.True(MenuItem(agent, "m_mnuShow").Enabled)
                Assert.Equal(main.frm_Agent_mnu_Disable, MenuItem(agent, "m_mnuDisable").Text)
                Assert.Same(main.iconDefault, main.mnkIcon.Icon)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FileOpenCommandsQuoteTheProgramAndTheFile()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(NewFolder())
            Try
                Dim command As String = """" & Application.StartupPath & "\belleno.exe"" ""%1"""
                Assert.Equal(command, Registry.ClassesRoot.OpenSubKey("MnkFile\shell\open\command").GetValue(""))
                Assert.Equal(command, Registry.ClassesRoot.OpenSubKey("*\shell\belleno\command").GetValue(""))
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SplashShapeLeavesOutANamedTransparencyColour()
        Using image As New Drawing.Bitmap(4, 4), splash As New frmSplashScreen()
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(image)
                g.Clear(Drawing.Color.White)
            End Using
            image.SetPixel(1, 2, Drawing.Color.Red)
            splash.SetBackgroundBitmap(image, Drawing.Color.White)
            Assert.True(splash.Region.IsVisible(1, 2))
            Assert.False(splash.Region.IsVisible(0, 0))
            Assert.False(splash.Region.IsVisible(2, 2))
        End Using
    End Sub

    ''' <summary>
    ''' The start's last step (StartUp.CompleteUpdate) with the settings of a new folder.
    ''' </summary>
    Private Shared Sub CompleteUpdate()
        main.configMnk = New CConfig(Path.Combine(NewFolder(), "config.dat"))
        CLocalizzazione.LoadLanguage("italian", False)
        main.mnkCertificato = New Belleno.Security.Certificato()
        StartUp.CompleteUpdate()
    End Sub

    <Fact>
    Public Sub NewFeaturesLongerThan255LinesAreShownOnce()
        Dim newFeats As String = Path.Combine(Application.StartupPath, "Manuals\NewFeats_it.txt")
        Dim oldFeats As String = Path.Combine(Application.StartupPath, "Manuals\OldFeats_it.txt")
        Dim lines As New List(Of String) From {"Novità della versione"}
        For i As Integer = 1 To 298
            lines.Add("Riga " & i)
        Next
        lines.Add("Buon lavoro")
        File.WriteAllLines(newFeats, lines)
        Using answer As New DialogAnswerer()
            Dim body As String = ""
            answer.CustomFor = GetType(frmNewFeatures)
            answer.Custom = Function(f As Form)
                                If Not TypeOf f Is frmNewFeatures Then Return False
                                Dim news As frmNewFeatures = CType(f, frmNewFeatures)
                                body = news.txtBody.Text
                                news.chkVisualizza.Checked = True
                                news.btnOk.PerformClick()
                                Return True
                            End Function
            Try
                CompleteUpdate()
                Assert.Contains("Riga 1" & vbCrLf, body)
                Assert.Contains("Riga 298", body)
                Assert.False(File.Exists(newFeats))
                Assert.True(File.Exists(oldFeats))
            Finally
                File.Delete(newFeats)
                File.Delete(oldFeats)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub HelperStaysForTheNextStartWhenACopyOfItFails()
        Dim helper As String = Path.Combine(Application.StartupPath, "RunOnce115.exe")
        Dim inUse As String = Path.Combine(Application.StartupPath, "macros\in-uso")
        Directory.CreateDirectory(inUse)
        File.WriteAllText(helper, "aggiornamento")
        File.WriteAllText(Path.Combine(inUse, "RunOnce115.exe"), "copia precedente")
        Try
            Using answer As New DialogAnswerer(), held As New FileStream(Path.Combine(inUse, "RunOnce115.exe"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                CompleteUpdate()
                Assert.Equal(1, answer.Seen.Count)
            End Using
            Assert.True(File.Exists(helper))
        Finally
            File.Delete(helper)
            Directory.Delete(inUse, True)
        End Try
    End Sub

    <Fact>
    Public Sub DisableAndEnableSwitchTheAgent()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(NewFolder())
            Try
                Dim disable As MenuItem = MenuItem(agent, "m_mnuDisable")
                disable.PerformClick()
                Assert.False(MenuItem(agent, "m_mnuShow").Enabled)
                Assert.True(disable.Enabled)
                Assert.Equal(main.frm_Agent_mnu_Enable, disable.Text)
                Assert.Same(main.iconOff, main.mnkIcon.Icon)
                Assert.True(main.myCPin.Reset)
                disable.PerformClick()
                Assert.True(MenuItem(agent, "m_mnuShow").Enabled)
                Assert.Equal(main.frm_Agent_mnu_Disable, disable.Text)
                Assert.Same(main.iconDefault, main.mnkIcon.Icon)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SetupSavesTheChangedSettings()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            answer.CustomFor = GetType(frmSetup)
            answer.Custom = Function(f As Form)
                                If Not TypeOf f Is frmSetup Then Return False
                                Dim setup As frmSetup = CType(f, frmSetup)
                                setup.txtPin.Text = "15"
                                setup.btnPin.PerformClick()
                                setup.txtAMTimeout.Text = "2500"
                                setup.btnActiveMonitor.PerformClick()
                                setup.cmbLanguages.Text = "english"
                                setup.btnClose.PerformClick()
                                Return True
                            End Function
            Dim agent As CBelleno = NewAgent(dir)
            Try
                MenuItem(agent, "m_mnuSetup").PerformClick()
                Dim saved As New CConfig(Path.Combine(dir, "config.dat"))
                Assert.Equal(15000, saved.PinTimeOut)
                Assert.Equal(2500, saved.ActiveMonitorTimeOut)
                Assert.Equal("english", saved.CurrentLanguage)
                Assert.Equal(main.frm_Agent_mnu_Setup, MenuItem(agent, "m_mnuSetup").Text)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SetupRefusesTimeoutsTooLongOrNotNumbers()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim failure As Exception = Nothing
            Dim colours As New List(Of Drawing.Color)
            answer.CustomFor = GetType(frmSetup)
            answer.Custom = Function(f As Form)
                                If Not TypeOf f Is frmSetup Then Return False
                                Dim setup As frmSetup = CType(f, frmSetup)
                                Try
                                    setup.txtPin.Text = "99999999999"
                                    setup.btnPin.PerformClick()
                                    colours.Add(setup.txtPin.ForeColor)
                                    setup.txtPin.Text = "3 minuti"
                                    setup.btnPin.PerformClick()
                                    colours.Add(setup.txtPin.ForeColor)
                                    setup.txtAMTimeout.Text = "99999999999"
                                    setup.btnActiveMonitor.PerformClick()
                                    colours.Add(setup.txtAMTimeout.ForeColor)
                                Catch ex As Exception
                                    failure = ex
                                End Try
                                setup.btnClose.PerformClick()
                                Return True
                            End Function
            Dim agent As CBelleno = NewAgent(dir)
            Try
                MenuItem(agent, "m_mnuSetup").PerformClick()
                Assert.Null(failure)
                Assert.Equal({Drawing.Color.Red, Drawing.Color.Red, Drawing.Color.Red}, colours)
                Dim saved As New CConfig(Path.Combine(dir, "config.dat"))
                Assert.Equal(10000, saved.PinTimeOut)
                Assert.Equal(1500, saved.ActiveMonitorTimeOut)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ChangingThePinReencryptsTheMacroFiles()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(dir)
            Try
                Dim oldKey As String = main.mnkCertificato.EncryptedKey("2468")
                Belleno.Cryptography.Utility.EncStringInFile("<urls>hide</urls>", Path.Combine(dir, "Hidelist.dat"), oldKey)
                Belleno.Cryptography.Utility.EncStringInFile("<urls>force</urls>", Path.Combine(dir, "Forcelist.dat"), oldKey)
                Belleno.Cryptography.Utility.EncStringInFile("<sito/>", Path.Combine(dir, "sito.xml.mmnk"), oldKey)
                Belleno.Cryptography.Utility.EncByteInFile(New Byte() {1, 2, 3}, Path.Combine(dir, "login.mrec"), oldKey)
                answer.OldPin = "2468"
                answer.NewPin = "1357"
                MenuItem(agent, "m_mnuChangePin").PerformClick()
                Dim newKey As String = main.mnkCertificato.EncryptedKey("1357")
                Dim text As String = ""
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(dir, "Hidelist.dat"), newKey))
                Assert.Equal("<urls>hide</urls>", text)
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(dir, "Forcelist.dat"), newKey))
                Assert.Equal("<urls>force</urls>", text)
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(dir, "sito.xml.mmnk"), newKey))
                Assert.Equal("<sito/>", text)
                Dim bytes As Byte() = Nothing
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInByte(bytes, Path.Combine(dir, "login.mrec"), newKey))
                Assert.Equal(New Byte() {1, 2, 3}, bytes)
                ' No identity was kept: none is made from another file's data.
                text = ""
                Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(dir, "identita.mdat"), newKey)
                Assert.DoesNotContain("force", text)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LiveUpdateFetchesTheNewerUpdate()
        Dim config As String = Path.Combine(Application.StartupPath, "Belleno.exe.config")
        Dim original As String = File.ReadAllText(config)
        Dim uab As String = Path.Combine(Application.StartupPath, "UAB")
        Using server As New StandInServer(), answer As New DialogAnswerer()
            Using zip As New System.IO.Compression.ZipArchive(File.Create(Path.Combine(server.UpdatesFolder, "Mobile_2.2.zip")), System.IO.Compression.ZipArchiveMode.Create)
                zip.CreateEntry("leggimi.txt")
            End Using
            File.WriteAllText(config, Text.RegularExpressions.Regex.Replace(original, "<value>https?://[^<]*</value>", "<value>" & server.Address & "</value>"))
            answer.NewPin = "2468"
            answer.Buttons.Enqueue("Yes")
            answer.Buttons.Enqueue("Cancel")
            main.strApplicationVersion = APPLICATION_VERSION
            Dim agent As CBelleno = NewAgent(NewFolder())
            Try
                Dim fetched As String = Path.Combine(uab, "Mobile_2.2.zip")
                Dim waited As Integer = 0
                While answer.Buttons.Count > 0 AndAlso waited < 300
                    Application.DoEvents()
                    Threading.Thread.Sleep(100)
                    waited += 1
                End While
                Assert.True(server.Received("CheckUpdate"))
                Assert.True(File.Exists(fetched))
                Assert.Equal(0, answer.Buttons.Count)
            Finally
                StopAgent(agent)
                File.WriteAllText(config, original)
                If Directory.Exists(uab) Then Directory.Delete(uab, True)
            End Try
        End Using
    End Sub

End Class
