Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Xunit
Imports Belleno.Security

Public Class SmartPanelTests

    Private Const URL As String = "http://www.example.test/login.php"

    ' A site's login page: a search form first, then the login form.
    Private Const PAGE As String = _
        "<html><body>" & _
        "<form action='/cerca'><input name='q'><input type='submit' value='Cerca'></form>" & _
        "<form name='login' method='post' action='/entra.php'>" & _
        "<input name='user'><input type='password' name='pass'>" & _
        "<input type='checkbox' name='ricorda' value='1'>" & _
        "<select name='lingua'><option value='it'>Italiano</option><option value='en'>English</option></select>" & _
        "<input type='submit' value='Entra'></form>" & _
        "</body></html>"

    Private Shared Function Field(ByVal doc As mshtml.HTMLDocumentClass, ByVal name As String) As mshtml.IHTMLElement
        For Each el As mshtml.IHTMLElement In doc.getElementsByTagName("*")
            If CStr(el.getAttribute("name")) = name Then Return el
        Next
        Return Nothing
    End Function

    ' A user folder whose settings want the Smart Panel, so that the start creates
    ' main.ShellWindowsHandler.
    Private Shared Function SmartPanelUser() As String
        Dim dir As String = NewFolder()
        Dim config As New CConfig(Path.Combine(dir, "config.dat"))
        config.WantTB = True
        config.SaveCryptoXML()
        Return dir
    End Function

    <Fact>
    Public Sub ParserReadsEveryFormAndFindsTheOneWithThePassword()
        Dim doc As New mshtml.HTMLDocumentClass(PAGE, URL)
        Field(doc, "user").setAttribute("value", "mario")
        Field(doc, "pass").setAttribute("value", "segreto")
        Field(doc, "lingua").getElementsByTagName("option").Cast(Of mshtml.IHTMLElement)().Last().setAttribute("selected", True)

        Dim parser As New HTMLParser(doc)
        parser.parseDocument()

        Assert.Equal(2, parser.dsPage.Tables.Count)
        Assert.Equal("form1", parser.dsPage.Tables(0).TableName)
        Assert.Equal("login", parser.FormInSubmit)
        Dim login As DataTable = parser.dsPage.Tables("login")
        Assert.Equal("mario", login.Select("name='user'")(0)("value"))
        Assert.Equal("password", login.Select("name='pass'")(0)("type"))
        Assert.Equal("False", login.Select("name='ricorda'")(0)("value"))
        Assert.Equal("1", login.Select("name='ricorda'")(0)("subvalue"))
        Assert.Equal("en", login.Select("name='lingua'")(0)("value"))
        Assert.True(New TBUtility().AutoSubmitEnable(login))
    End Sub

    <Fact>
    Public Sub AutoFillerFillsTheSavedVersionIntoTheForm()
        Dim dir As String = NewFolder()
        main.configMnk = New CConfig(Path.Combine(dir, "config.dat"))
        main.myToken = Nothing
        main.myCPin = New CPin()
        main.mnkCertificato = New Certificato()
        Dim file As String = Path.Combine(dir, "www.example.test.xml.mmnk")

        ' Saved as frm_SalvaUrl saves the form HTMLParser read
        Dim typed As New mshtml.HTMLDocumentClass(PAGE, URL)
        Field(typed, "user").setAttribute("value", "mario")
        Field(typed, "pass").setAttribute("value", "segreto")
        Field(typed, "ricorda").setAttribute("checked", True)
        Dim parser As New HTMLParser(typed)
        parser.parseDocument()
        Dim tbm As New TBMacroFile(file, URL, "personale", "Example", 1)
        tbm.SaveNew(parser.dsPage.Tables("login"), False)

        Dim doc As New mshtml.HTMLDocumentClass(PAGE, URL)
        Dim frm As mshtml.HTMLFormElement = Nothing
        Dim filler As New AutoFiller(file, doc)
        Assert.True(filler.FillFormSelected("Example", "personale", frm, 0, 0))
        Assert.True(filler.Autofilled)
        Assert.Equal("mario", Field(doc, "user").getAttribute("value"))
        Assert.Equal("segreto", Field(doc, "pass").getAttribute("value"))
        Assert.True(CBool(Field(doc, "ricorda").getAttribute("checked")))
        Assert.Equal("", Field(doc, "q").getAttribute("value"))
        Assert.NotNull(frm)
    End Sub

    <Fact>
    Public Sub SubmitOfTheLoginFormIsSavedToTheSiteFile()
        Dim dir As String = SmartPanelUser()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            answer.Pin = "2468"
            answer.CustomFor = GetType(frm_SalvaUrl)
            answer.Custom = Function(f)
                                If Not TypeOf f Is frm_SalvaUrl Then Return False
                                Dim salva As frm_SalvaUrl = CType(f, frm_SalvaUrl)
                                salva.txt_URL.Text = "Example"
                                salva.txt_MacroName.Text = "personale"
                                salva.btn_Salva.PerformClick()
                                Return True
                            End Function
            ' The images the program's start loads (the panel's background among them)
            GetType(main).GetMethod("LoadVersionResource", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
            Dim agent As CBelleno = NewAgent(dir)
            Try
                SHDocVw.InternetExplorerClass.Pages(URL) = PAGE
                Dim ie As New SHDocVw.InternetExplorerClass()
                ie.Navigate(URL)

                ' The listener the start's ShellWindowsListener gave the window. The site's file
                ' name comes from IE's window (GetFileName), which is not here: it is set as
                ' GetFileName would make it.
                Dim listeners As IDictionary = CType(GetType(ShellWindowsListener).GetField("m_listeners", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main.ShellWindowsHandler), IDictionary)
                Dim listener As BrowserListener = CType(listeners(ie), BrowserListener)
                Dim macroDir As String = main.macroFilePath & main.mnkCertificato("") & "\"
                listener.nomeFileMacro = macroDir & "www.example.test.xml.mmnk"
                ' With the site known the panel shows beside the login page
                Assert.True(listener.getfocus())
                Assert.True(ShellWindowsListener.ToolBarController.Visible)

                Dim doc As mshtml.HTMLDocumentClass = CType(ie.Document, mshtml.HTMLDocumentClass)
                Field(doc, "user").setAttribute("value", "mario")
                Field(doc, "pass").setAttribute("value", "segreto")
                CType(doc.forms.Cast(Of Object)().Last(), mshtml.HTMLFormElement).submit()

                Assert.Equal("http://www.example.test/entra.php", SHDocVw.InternetExplorerClass.Addresses.Last())
                Dim tbm As New TBMacroFile(listener.macroDIR & "www.example.test.xml.mmnk", "", "", "", 0)
                Dim xml As XmlDocument = tbm.Load()
                Assert.NotNull(xml)
                Assert.Equal("login", tbm.Forms(0).formname)
                Assert.Equal("segreto", xml.SelectSingleNode("/site/form[@descr='Example']/ver[@descr='personale']/input[@name='pass']").InnerText)
                Assert.Equal(URL, xml.DocumentElement.GetAttribute("url"))
                Assert.True(main.macros.IsPresent("Example · personale"))
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ListenerLeavesTheBrowserOnQuitBeforeAPageAndOnUninstall()
        Dim dir As String = SmartPanelUser()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(dir)
            Try
                Dim listeners As IDictionary = CType(GetType(ShellWindowsListener).GetField("m_listeners", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main.ShellWindowsHandler), IDictionary)
                ' A window closed before any page completes
                Dim vuota As New SHDocVw.InternetExplorerClass()
                Assert.True(listeners.Contains(vuota))
                vuota.Quit()
                Assert.False(listeners.Contains(vuota))

                SHDocVw.InternetExplorerClass.Pages(URL) = PAGE
                Dim ie As New SHDocVw.InternetExplorerClass()
                ie.Navigate(URL)
                Dim listener As BrowserListener = CType(listeners(ie), BrowserListener)
                Dim browser As System.Runtime.InteropServices.UCOMIConnectionPoint = Nothing
                Dim document As System.Runtime.InteropServices.UCOMIConnectionPoint = Nothing
                CType(ie, System.Runtime.InteropServices.UCOMIConnectionPointContainer).FindConnectionPoint(GetType(SHDocVw.DWebBrowserEvents2).GUID, browser)
                CType(ie.Document, System.Runtime.InteropServices.UCOMIConnectionPointContainer).FindConnectionPoint(GetType(mshtml.HTMLDocumentEvents2).GUID, document)
                ' Every listener of the window has advised a sink on its page.
                Assert.Contains(listener, CType(browser, mshtml.ConnectionPoint).Sinks())
                Dim pagina As Integer = CType(document, mshtml.ConnectionPoint).Sinks().Length
                listener.Uninstall()
                Assert.DoesNotContain(listener, CType(browser, mshtml.ConnectionPoint).Sinks())
                Assert.Equal(pagina - 1, CType(document, mshtml.ConnectionPoint).Sinks().Length)
                ie.Quit()
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PageStateOfAWindowWithoutDocumentIsEmpty()
        Dim pageLoaded As String = "complete", frameName As String = "login", frameSrc As String = URL
        IE.IEUrl.GetIEInfo(0, frameName, frameSrc, pageLoaded)
        Assert.Equal("", pageLoaded)
        Assert.Equal("", frameName)
        Assert.Equal("", frameSrc)
    End Sub

    <Fact>
    Public Sub ToolbarItemTwiceSavesWantTBAndSwitchesItsText()
        Dim dir As String = SmartPanelUser()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(dir)
            Try
                Dim item As MenuItem = agent.m_mnuInstallToolbar
                Assert.Equal(main.frm_Agent_UninstallToolbar, item.Text)
                item.PerformClick()
                Assert.Equal(main.frm_Agent_InstallToolbar, item.Text)
                Assert.False(New CConfig(Path.Combine(dir, "config.dat")).WantTB)
                item.PerformClick()
                Assert.Equal(main.frm_Agent_UninstallToolbar, item.Text)
                Assert.True(New CConfig(Path.Combine(dir, "config.dat")).WantTB)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

End Class
