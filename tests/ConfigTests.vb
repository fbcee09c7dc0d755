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

End Class
