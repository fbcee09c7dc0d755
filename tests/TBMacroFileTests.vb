Imports System.IO
Imports System.Xml
Imports Xunit
Imports Belleno.Cryptography
Imports Belleno.Security

Public Class TBMacroFileTests

    ' The user's files are keyed by mnkCertificato.EncryptedKey(myCPin.PIN); a fresh CPin has the
    ' PIN it gets before any check, the same key for every file of the test.
    Private Shared Sub NewUser(ByVal dir As String)
        main.configMnk = New CConfig(Path.Combine(dir, "config.dat"))
        main.myToken = Nothing
        main.myCPin = New CPin()
        main.mnkCertificato = New Certificato()
    End Sub

    ' The table HTMLParser gives for a form: TableName is the form name, a row per field.
    Private Shared Function LoginForm(ByVal user As String, ByVal password As String) As DataTable
        Dim dt As New DataTable("login")
        dt.Columns.Add("name")
        dt.Columns.Add("type")
        dt.Columns.Add("value")
        dt.Columns.Add("subvalue")
        dt.Rows.Add("user", "text", user, "")
        dt.Rows.Add("pass", "password", password, "")
        dt.Rows.Add("ricorda", "checkbox", True, "1")
        Return dt
    End Function

    <Fact>
    Public Sub SiteFormSavedIsReadBackAndUpdateAddsAVersion()
        Dim dir As String = NewFolder()
        NewUser(dir)
        Dim file As String = Path.Combine(dir, "www.example.com.xml.mmnk")

        ' As frm_SalvaUrl saves: version description, then site name.
        Dim tbm As New TBMacroFile(file, "http://www.example.com/login", "personale", "Example", 1)
        Assert.False(tbm.esiste)
        tbm.SaveNew(LoginForm("mario", "segreto"), False)
        Assert.True(tbm.esiste)
        Assert.DoesNotContain("segreto", System.IO.File.ReadAllText(file))

        Dim letto As New TBMacroFile(file, "", "", "", 0)
        Dim doc As XmlDocument = letto.Load()
        Assert.Equal(1, letto.Forms.Length)
        Assert.Equal("login", letto.Forms(0).formname)
        Assert.Equal("Example", letto.Forms(0).formdescription)
        Assert.Equal(1, letto.Forms(0).FormAutoFillValue)
        Assert.Equal(1, letto.Forms(0).VersionCount)
        Assert.Equal("segreto", doc.SelectSingleNode("/site/form[@descr='Example']/ver[@descr='personale']/input[@name='pass' and @type='password']").InnerText)
        Assert.True(letto.checkVersionRegistered(New String() {"user=mario", "pass=segreto"}, "login"))
        Assert.False(letto.checkVersionRegistered(New String() {"user=mario", "pass=nuova"}, "login"))

        Dim altra As New TBMacroFile(file, "http://www.example.com/login", "lavoro", "Example", 1)
        Assert.True(altra.esiste)
        altra.Update(LoginForm("mario", "nuova"), False)

        letto = New TBMacroFile(file, "", "", "", 0)
        letto.Load()
        Assert.Equal(1, letto.Forms.Length)
        Assert.Equal(2, letto.Forms(0).VersionCount)
        Assert.True(letto.checkVersionRegistered(New String() {"user=mario", "pass=nuova"}, "login"))
    End Sub

    <Fact>
    Public Sub UrlListsFindTheSitesWrittenInTheirFiles()
        Dim dir As String = NewFolder()
        NewUser(dir)
        Dim key As String = main.mnkCertificato.EncryptedKey(main.myCPin.PIN)

        Dim hide As String = Path.Combine(dir, "Hidelist.dat")
        Assert.Equal(0, Utility.EncStringInFile("www.example.com" & vbCrLf & "mail.example.org" & vbCrLf, hide, key))
        Dim hideList As New CUrlHideList(hide)
        Assert.Equal(1, hideList.ThereIsUrl("Mail.Example.org"))
        Assert.Equal(-1, hideList.ThereIsUrl("www.other.com"))

        ' A missing list starts empty, as a file RecryptMacros can re-key.
        Dim force As String = Path.Combine(dir, "Forcelist.dat")
        Dim forceList As New CUrlForceList(force)
        Assert.True(System.IO.File.Exists(force))
        Assert.Equal(-1, forceList.ThereIsUrl("bank.example.com"))
        Assert.Equal(0, Utility.EncStringInFile("bank.example.com", force, key))
        Assert.Equal(0, forceList.ThereIsUrl("bank.example.com"))
    End Sub

    <Fact>
    Public Sub OldToolbarMacroIsReadBackAsItsXml()
        Dim dir As String = NewFolder()
        Dim xml As String = "<site url=""http://www.example.com/""><form name=""login"" descr=""Example"" autofill=""0""><ver descr=""personale""><input name=""pass"" type=""password"">segreto</input></ver></form></site>"
        Dim plain As String = Path.Combine(dir, "old.xml")
        System.IO.File.WriteAllText(plain, "<?xml version=""1.0"" encoding=""utf-8""?>" & xml)

        Dim old As String = Path.Combine(dir, "www.example.com.mnk")
        Assert.Equal(0, mySecurity.EncFile(main.mnkCryptKey, plain, old, Crypter.CryptAlgorithms.Rijndael))
        Assert.Equal(xml, Sistema.Utility.DecryptOldToolbarMacro(old))

        Dim other As String = Path.Combine(dir, "other.mnk")
        Assert.Equal(0, mySecurity.EncFile("12345678", plain, other, Crypter.CryptAlgorithms.Rijndael))
        Assert.Equal("", Sistema.Utility.DecryptOldToolbarMacro(other))
        Assert.Equal("", Sistema.Utility.DecryptOldToolbarMacro(Path.Combine(dir, "missing.mnk")))
    End Sub

End Class
