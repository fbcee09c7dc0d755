Imports System.IO
Imports Xunit
Imports Belleno.Cryptography
Imports Belleno.Security

Public Class MainWindowTests

    ' The key MdlXmlManage reads and writes GenericInfo.dat with, and CGenericInfo creates it with.
    Private Const CHIAVE_ALBERO As String = "<ENCRYPTION_PASSWORD>"

    ''' <summary>
    ''' The module state the window uses, in a new folder: settings, the tree, the macros (the
    ''' certificate is not found here, so the user's macro folder is main.macroFilePath itself).
    ''' </summary>
    Private Shared Function Prepara() As String
        Dim dir As String = NewFolder()
        main.configMnk = New CConfig(Path.Combine(dir, "config.dat"))
        CLocalizzazione.LoadLanguage("english", False)
        main.GENERIC_INFO_XML = dir & "\GenericInfo.dat"
        main.GenericInfo = New CGenericInfo(main.GENERIC_INFO_XML)
        main.macroFilePath = dir & "\"
        main.myToken = Nothing
        main.mnkCertificato = New Certificato()
        main.myCPin = New CPin()
        main.macros = New CMacroCollection(dir & "\macro.dat", "")
        Return dir
    End Function

    Private Shared Function AlberoSalvato() As String
        Dim xml As String = ""
        Assert.Equal(0, Utility.DecFileInString(xml, main.GENERIC_INFO_XML, CHIAVE_ALBERO))
        Return xml
    End Function

    <Fact>
    Public Sub FoldersAreAddedRenamedAndDeletedInGenericInfo()
        Prepara()
        Using answer As New DialogAnswerer(), frm As New frmBelleno(Nothing, False, False, False)
            frm.NodeToOpen = "Belleno"
            frm.Show()
            Dim radice As TreeNode = frm.tvAccessi.Nodes(0)
            Assert.Equal("Database-Accessi", radice.Name)

            Assert.True(frm.AggiungiCartella(radice, "Lavoro"))
            Assert.Contains("<Lavoro descr=""Lavoro""", AlberoSalvato())
            ' A name already in the tree would make MdlXmlManage find the other element.
            Assert.False(frm.AggiungiCartella(frm.tvAccessi.Nodes(0), "Belleno"))

            Assert.True(frm.RinominaCartella(frm.tvAccessi.SelectedNode, "Ufficio"))
            Assert.Contains("<Lavoro descr=""Ufficio""", AlberoSalvato())

            answer.Buttons.Enqueue("Yes")
            frm.EliminaSelezionato()
            Assert.DoesNotContain("Ufficio", AlberoSalvato())
            Assert.Contains("<Belleno descr=""Belleno""", AlberoSalvato())
        End Using
    End Sub

    <Fact>
    Public Sub MacroIsRenamedAndDeletedFromTheWindow()
        Dim dir As String = Prepara()
        ' The collection keeps a macro while its recording is in main.macroFilePath; Remove deletes
        ' the recording from the macros folder beside the program.
        File.WriteAllText(Path.Combine(dir, "posta.mrec"), "x")
        Dim programma As String = Path.Combine(Application.StartupPath, "macros")
        Dim creata As Boolean = Not Directory.Exists(programma)
        Directory.CreateDirectory(programma)
        File.WriteAllText(Path.Combine(programma, "posta.mrec"), "x")
        Try
            Dim m As New CMacro()
            m.ApplicationName = "outlook"
            m.MacroName = "Posta"
            m.MacroFileName = "posta.mrec"
            m.Notes = "casa"
            Assert.Equal(1, main.macros.Add(m))
            Using answer As New DialogAnswerer(), frm As New frmBelleno(Nothing, False, False, False)
                frm.NodeToOpen = "Belleno"
                frm.Show()
                frm.tvAccessi.SelectedNode = frmBelleno.CercaNodo(frm.tvAccessi.Nodes, "Posta")
                Assert.Equal("Posta", frm.txtNomeMacro.Text)

                answer.CustomFor = GetType(frmEditMacro)
                answer.Custom = Function(f As Form)
                                    If Not TypeOf f Is frmEditMacro Then Return False
                                    CType(f, frmEditMacro).txtNomeMacro.Text = "Posta di casa"
                                    CType(f, frmEditMacro).btnOK.PerformClick()
                                    Return True
                                End Function
                frm.ModificaSelezionato()
                Dim salvate As New CMacroCollection(dir & "\macro.dat", "")
                Assert.Equal("Posta di casa", salvate.ListaMacro(0).MacroName)
                Assert.Equal("casa", salvate.ListaMacro(0).Notes)
                Assert.Equal("Posta di casa", frm.tvAccessi.SelectedNode.Text)

                answer.Buttons.Enqueue("Yes")
                frm.EliminaSelezionato()
                Assert.Equal(0, New CMacroCollection(dir & "\macro.dat", "").NumeroMacro)
                Assert.False(File.Exists(Path.Combine(programma, "posta.mrec")))
                Assert.Null(frmBelleno.CercaNodo(frm.tvAccessi.Nodes, "Posta di casa"))
            End Using
        Finally
            File.Delete(Path.Combine(programma, "posta.mrec"))
            If creata Then Directory.Delete(programma, True)
        End Try
    End Sub

    ' A login of the list with its recording in main.macroFilePath.
    Private Shared Function NuovaMacro(ByVal dir As String, ByVal nome As String, ByVal registrazione As String) As CMacro
        File.WriteAllText(Path.Combine(dir, registrazione), "x")
        Dim m As New CMacro()
        m.ApplicationName = "outlook"
        m.MacroName = nome
        m.MacroFileName = registrazione
        Return m
    End Function

    <Fact>
    Public Sub MacroAddedAfterARenameOrADeleteKeepsThem()
        Dim dir As String = Prepara()
        Dim programma As String = Path.Combine(Application.StartupPath, "macros")
        Dim creata As Boolean = Not Directory.Exists(programma)
        Directory.CreateDirectory(programma)
        File.WriteAllText(Path.Combine(programma, "banca.mrec"), "x")
        Try
            Dim posta As CMacro = NuovaMacro(dir, "Posta", "posta.mrec")
            Assert.Equal(1, main.macros.Add(posta))
            Dim rinominata As CMacro = NuovaMacro(dir, "Posta di casa", "posta.mrec")
            Assert.Equal(1, main.macros.Modify(posta, rinominata))
            Assert.Equal(2, main.macros.Add(NuovaMacro(dir, "Banca", "banca.mrec")))
            Dim salvate As New CMacroCollection(dir & "\macro.dat", "")
            Assert.Equal(New String() {"Posta di casa", "Banca"}, salvate.ListaMacro.Select(Function(m) m.MacroName).ToArray())

            Assert.Equal(1, main.macros.Remove(New TreeNode("Banca"), False))
            Assert.Equal(2, main.macros.Add(NuovaMacro(dir, "Lavoro", "lavoro.mrec")))
            salvate = New CMacroCollection(dir & "\macro.dat", "")
            Assert.Equal(New String() {"Posta di casa", "Lavoro"}, salvate.ListaMacro.Select(Function(m) m.MacroName).ToArray())
        Finally
            File.Delete(Path.Combine(programma, "banca.mrec"))
            If creata Then Directory.Delete(programma, True)
        End Try
    End Sub

    <Fact>
    Public Sub RemoveLeavesAListItCannotReadAsItIs()
        Dim dir As String = Prepara()
        Assert.Equal(1, main.macros.Add(NuovaMacro(dir, "Posta", "posta.mrec")))
        ' The list file cut short: it no longer decrypts.
        Dim lista As String = Path.Combine(dir, "macro.dat")
        Dim tronca As Byte() = File.ReadAllBytes(lista).Take(CInt(New FileInfo(lista).Length) - 5).ToArray()
        File.WriteAllBytes(lista, tronca)
        Assert.Equal(0, main.macros.Remove(New TreeNode("Posta"), False))
        Assert.Equal(tronca, File.ReadAllBytes(lista))
    End Sub

    <Fact>
    Public Sub MacroWithAnyCharacterInItsNameIsSavedInTheTree()
        Dim dir As String = Prepara()
        Assert.Equal(1, main.macros.Add(NuovaMacro(dir, "C++ #1 *", "c.mrec")))
        Using answer As New DialogAnswerer(), frm As New frmBelleno(Nothing, False, False, False)
            frm.NodeToOpen = "Belleno"
            frm.Show()
            Assert.Contains("descr=""C++ #1 *""", AlberoSalvato())
            Assert.NotNull(frmBelleno.CercaNodo(frm.tvAccessi.Nodes, "C++ #1 *"))
        End Using
    End Sub

    <Fact>
    Public Sub IdentityEntriesAreSavedAndDeletedInIdentitaMdat()
        Dim dir As String = Prepara()
        Using answer As New DialogAnswerer(), frm As New frmBelleno(Nothing, False, False, False)
            frm.NodeToOpen = "Identita-Digitale"
            frm.Show()
            ' The window made identita.mdat with one empty entry per table; Persona comes first.
            frm.Campi(0).Text = "Mario"
            Assert.True(frm.SalvaVoce())
            frm.Campi(18).Text = "non una e-mail"
            Assert.False(frm.SalvaVoce())
            Assert.Contains(main.frm_ProfiloPersonale_Error & ": ", String.Join("|", answer.Seen))
            frm.Campi(18).Text = "mario@example.com"
            Assert.True(frm.SalvaVoce())

            answer.Buttons.Enqueue("Yes")
            frm.NuovaVoce()
            frm.Campi(0).Text = "Luigi"
            Assert.True(frm.SalvaVoce())
            Dim letta As New CIdentita(dir & "\")
            Assert.True(letta.LeggiDati())
            Dim persone As DataTable = letta.Dati.Tables("Persona")
            Assert.Equal(2, persone.Rows.Count)
            Assert.Equal("Mario", persone.Rows(0)(0))
            Assert.Equal("mario@example.com", persone.Rows(0)(18))
            Assert.Equal("Luigi", persone.Rows(1)(0))
            Assert.Equal(12, letta.Dati.Tables.Count)

            answer.Buttons.Enqueue("Yes")
            frm.EliminaVoce()
            letta = New CIdentita(dir & "\")
            Assert.True(letta.LeggiDati())
            Assert.Equal(1, letta.Dati.Tables("Persona").Rows.Count)
            Assert.Equal("Mario", letta.Dati.Tables("Persona").Rows(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub OldIdentityFileIsMigratedAndADamagedOneIsKept()
        Dim dir As String = Prepara()
        Dim vecchio As String = Path.Combine(dir, "identita.dat")
        Dim chiaro As String = Path.Combine(dir, "identita.xml")
        File.WriteAllText(chiaro, "<NewDataSet><Persona><Column1>Mario</Column1></Persona></NewDataSet>")
        Assert.Equal(0, mySecurity.EncFile(main.mnkCertificato(""), chiaro, vecchio, Crypter.CryptAlgorithms.Rijndael))
        Dim letta As New CIdentita(dir & "\")
        Assert.True(letta.LeggiDati())
        Assert.Equal("Mario", letta.Dati.Tables("Persona").Rows(0)(0))
        Assert.False(File.Exists(vecchio))

        ' An old file that does not decrypt (its end is missing) stays where it is.
        File.Delete(Path.Combine(dir, "identita.mdat"))
        mySecurity.EncFile(main.mnkCertificato(""), chiaro, vecchio, Crypter.CryptAlgorithms.Rijndael)
        Dim dati As Byte() = File.ReadAllBytes(vecchio)
        File.WriteAllBytes(vecchio, dati.Take(dati.Length - 5).ToArray())
        Assert.False(New CIdentita(dir & "\").LeggiDati())
        Assert.Equal(dati.Length - 5, New FileInfo(vecchio).Length)
    End Sub

End Class
