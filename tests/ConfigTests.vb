Imports System.IO
Imports Xunit

Public Class ConfigTests

    <Fact>
    Public Sub SettingsSavedToConfigDatAreReadBackEncrypted()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim configFile As String = Path.Combine(dir, "config.dat")

        Dim first As New CConfig(configFile)
        Assert.True(File.Exists(configFile))
        Assert.Equal("italian", first.CurrentLanguage)
        first.CurrentLanguage = "english"
        first.HotKeyStartRec = "ALT + F5"
        first.PinTimeOut = 4321
        first.WantTB = False
        Assert.True(first.SaveCryptoXML())

        Assert.DoesNotContain("english", File.ReadAllText(configFile))
        Dim second As New CConfig(configFile)
        Assert.Equal("english", second.CurrentLanguage)
        Assert.Equal("ALT + F5", second.HotKeyStartRec)
        Assert.Equal(4321, second.PinTimeOut)
        Assert.False(second.WantTB)
    End Sub

    <Fact>
    Public Sub AutoSubmitAlertTurnedOffIsReadBackOff()
        Dim configFile As String = Path.Combine(NewFolder(), "config.dat")
        Dim first As New CConfig(configFile)
        Assert.True(first.ShowAutoSubmitAlert)
        first.ShowAutoSubmitAlert = False
        Assert.True(first.SaveCryptoXML())
        Assert.False(New CConfig(configFile).ShowAutoSubmitAlert)
    End Sub

    <Fact>
    Public Sub UnreadableOldConfigXmlGivesTheDefaults()
        Dim dir As String = NewFolder()
        File.WriteAllText(Path.Combine(dir, "config.xml"), "<config><Config>")
        Dim previous As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            Dim config As New CConfig(Path.Combine(dir, "config.dat"))
            Assert.Equal("italian", config.CurrentLanguage)
            Assert.Equal(10000, config.PinTimeOut)
            Assert.Equal("SHIFT + F9", config.HotKeyStartRec)
            Assert.True(File.Exists(Path.Combine(dir, "config.dat")))
        Finally
            Environment.CurrentDirectory = previous
        End Try
    End Sub

End Class
