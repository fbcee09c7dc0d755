Imports System.IO
Imports System.Resources
Imports System.Windows.Forms
Imports Xunit

Public Class LocalizationTests

    <Fact>
    Public Sub LoadLanguageFillsTheTextsOfTheChosenLanguage()
        CLocalizzazione.LoadLanguage("english", False)
        Dim english As String = main.frm_Setup_Title
        CLocalizzazione.LoadLanguage("italian", False)
        Assert.NotEqual(english, main.frm_Setup_Title)
        Assert.NotEqual("frm_Setup_Title", english)
        Assert.NotEqual("frm_Setup_Title", main.frm_Setup_Title)
    End Sub

    <Fact>
    Public Sub PartialLanguageFileIsListedAndMissingKeysFallBackToTheKey()
        Dim file As String = Path.Combine(Application.StartupPath, "languages", "Belleno.de.resources")
        Using writer As New ResourceWriter(file)
            writer.AddResource("frm_Setup_Title", "Einstellungen")
        End Using
        Try
            Assert.True(CLocalizzazione.GetLanguages().Contains("deutsch"))
            Assert.Equal("de", CLocalizzazione.RecuperaCodiceLingua("deutsch"))
            CLocalizzazione.LoadLanguage("deutsch", False)
            Assert.Equal("Einstellungen", main.frm_Setup_Title)
            Assert.Equal("frm_Setup_lbl_Hotkeys", main.frm_Setup_lbl_Hotkeys)
        Finally
            System.IO.File.Delete(file)
        End Try
        Assert.False(CLocalizzazione.GetLanguages().Contains("deutsch"))
    End Sub

    <Fact>
    Public Sub SwitchingLanguageInSetupChangesItsLabels()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        main.configMnk = New CConfig(Path.Combine(dir, "config.dat"))
        CLocalizzazione.LoadLanguage("italian", True)
        Using setup As New frmSetup()
            setup.Show()
            Dim italian As String = setup.lblHotKeys.Text
            setup.cmbLanguages.Text = "english"
            Assert.Equal("english", main.configMnk.CurrentLanguage)
            Assert.Equal(main.frm_Setup_lbl_Hotkeys, setup.lblHotKeys.Text)
            Assert.NotEqual(italian, setup.lblHotKeys.Text)
        End Using
    End Sub

End Class
