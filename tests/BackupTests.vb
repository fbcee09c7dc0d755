Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Backup and restore from the tray menu (Utility, Backup/Restore), to and from the backup service
''' of the stand-in server and a folder, with the dialogs answered as a user would.
''' </summary>
Public Class BackupTests

    Private Const PIN As String = "2468"
    Private Shared ReadOnly MacroBytes As Byte() = {10, 20, 30, 40, 50}
    Private Const SITO As String = "<sito><campo nome=""user"">mario</campo></sito>"
    Private Const IDENTITA As String = "<identita><nome>Mario</nome></identita>"

    ' ---- The agent, as in AgentTests ----

    ' ---- Data and dialogs ----

    ''' <summary>
    ''' Two macros as the program keeps them, encrypted with the user's key: a recording with
    ''' notes and an Internet Explorer site macro (full path, no notes); and the identity.
    ''' </summary>
    Private Shared Sub AddMacros(ByVal dir As String)
        Dim key As String = main.mnkCertificato.EncryptedKey(PIN)
        Belleno.Cryptography.Utility.EncByteInFile(CType(MacroBytes.Clone(), Byte()), Path.Combine(dir, "login.mrec"), key)
        main.macros.Add(NewMacro("notepad", "login.mrec", "Posta", "nota segreta"))
        Belleno.Cryptography.Utility.EncStringInFile(SITO, dir & "\sito.xml.mmnk", key)
        main.macros.Add(NewMacro("iexplorer", dir & "\sito.xml.mmnk", "Sito · accesso", ""))
        Belleno.Cryptography.Utility.EncStringInFile(IDENTITA, Path.Combine(dir, "identita.mdat"), key)
    End Sub

    Private Shared Function NewMacro(ByVal app As String, ByVal file As String, ByVal name As String, ByVal notes As String) As CMacro
        Dim m As New CMacro()
        m.ApplicationName = app
        m.FileName = file
        m.FileSize = 5
        m.MD5 = "abc"
        m.WindowsClassName = "Notepad"
        m.WindowCaption = "Senza titolo"
        m.WindowXPosition = 10
        m.WindowYPosition = 20
        m.URL = "http://www.example.com/"
        m.MacroFileName = file
        m.WindowXDim = 300
        m.WindowYDim = 200
        m.WindowStatus = 1
        m.FrameName = ""
        m.FrameUrl = ""
        m.MacroName = name
        m.MacroTime = New Date(2024, 3, 4, 5, 6, 7).ToString()
        m.IEToolbarSize = 0
        m.Notes = notes
        Return m
    End Function

    ''' <summary>A new computer: no macro files and an empty list.</summary>
    Private Shared Sub LoseMacros(ByVal dir As String)
        main.macros.Clear()
        For Each f As String In Directory.GetFiles(dir)
            If Not f.EndsWith("config.dat") Then File.Delete(f)
        Next
    End Sub

    Private Shared Sub AssertMacrosBack(ByVal dir As String)
        Dim key As String = main.mnkCertificato.EncryptedKey(PIN)
        Assert.Equal(2, main.macros.NumeroMacro)
        Dim login As CMacro = main.macros.ListaMacro(0)
        Assert.Equal("Posta", login.MacroName)
        Assert.Equal("nota segreta", login.Notes)
        Assert.Equal("Senza titolo", login.WindowCaption)
        Assert.Equal(300, login.WindowXDim)
        Assert.Equal(New Date(2024, 3, 4, 5, 6, 7), Date.Parse(login.MacroTime))
        Assert.Equal("Sito · accesso", main.macros.ListaMacro(1).MacroName)
        Dim bytes As Byte() = Nothing
        Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInByte(bytes, Path.Combine(dir, "login.mrec"), key))
        Assert.Equal(MacroBytes, bytes)
        Dim text As String = ""
        Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(dir, "sito.xml.mmnk"), key))
        Assert.Equal(SITO, text)
        Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(dir, "identita.mdat"), key))
        Assert.Equal(IDENTITA, text)
        ' The list kept on disk is the restored one.
        Assert.Equal(2, New CMacroCollection(dir & "\macro.dat", PIN).NumeroMacro)
    End Sub

    ''' <summary>
    ''' Answers the given forms once each, in this order, through the answerer's Custom; message
    ''' boxes get their first button.
    ''' </summary>
    Private Shared Sub Steps(ByVal answer As DialogAnswerer, ByVal ParamArray forms() As KeyValuePair(Of Type, Action(Of Form)))
        Dim queue As New Queue(Of KeyValuePair(Of Type, Action(Of Form)))(forms)
        answer.CustomFor = queue.Peek().Key
        answer.Custom = Function(f As Form)
                            If queue.Count = 0 OrElse f.GetType() IsNot queue.Peek().Key Then Return False
                            Dim current As KeyValuePair(Of Type, Action(Of Form)) = queue.Dequeue()
                            answer.CustomFor = If(queue.Count > 0, queue.Peek().Key, Nothing)
                            current.Value.Invoke(f)
                            Return True
                        End Function
    End Sub

    Private Shared Function [Step](Of T As Form)(ByVal act As Action(Of T)) As KeyValuePair(Of Type, Action(Of Form))
        Return New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f As Form) act(CType(f, T)))
    End Function

    Private Shared Function Choose(ByVal folder As Boolean) As KeyValuePair(Of Type, Action(Of Form))
        Return [Step](Of frmChoiceMethod)(Sub(f) CType(If(folder, f.btnFolder, f.btnServer), Button).PerformClick())
    End Function

    ''' <summary>
    ''' Mono's FolderBrowserDialog shows a CommonDialog+DialogForm: the folder is set on its
    ''' dialog (owner) and the form closed with OK.
    ''' </summary>
    Private Shared Function PickFolder(ByVal folder As String) As KeyValuePair(Of Type, Action(Of Form))
        Dim formType As Type = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)
        Return New KeyValuePair(Of Type, Action(Of Form))(formType, _
            Sub(f As Form)
                Dim dialog As FolderBrowserDialog = CType(formType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FolderBrowserDialog)
                dialog.SelectedPath = folder
                f.DialogResult = DialogResult.OK
            End Sub)
    End Function

    Private Shared Function Confirm(ByVal seen As List(Of String)) As KeyValuePair(Of Type, Action(Of Form))
        Return [Step](Of frmBackupRestore)(Sub(f)
                                               seen.Add(f.lblNumeroMacroBackup.Text & "|" & f.lblNumeroMacroBackup.Visible & "|" & f.lblDataUltimoBackup.Text)
                                               f.btnOk.PerformClick()
                                           End Sub)
    End Function

    ' ---- Tests ----

    <Fact>
    Public Sub BackupToTheServerAndRestoreFromIt()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = PIN
            answer.Pin = PIN
            Dim agent As CBelleno = NewAgent(dir)
            Try
                AddMacros(dir)
                Dim seen As New List(Of String)
                Steps(answer, Choose(False), Confirm(seen))
                MenuItem(agent, "m_mnuBackup").PerformClick()
                Assert.True(server.Received("StopBackup"))

                LoseMacros(dir)
                Steps(answer, Choose(False), Confirm(seen))
                MenuItem(agent, "m_mnuRestore").PerformClick()

                Assert.Equal(2, seen.Count)
                Assert.StartsWith(main.frm_restore_macro_available & " 2|True", seen(1))
                Assert.DoesNotContain(main.frm_Backup_NoBackup, seen(1))
                AssertMacrosBack(dir)
                Assert.Equal(2, answer.Seen.FindAll(Function(s) s.EndsWith(": OK")).Count)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BackupToAFolderAndRestoreFromIt()
        Dim dir As String = NewFolder()
        Dim target As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = PIN
            answer.Pin = PIN
            Dim agent As CBelleno = NewAgent(dir)
            Try
                AddMacros(dir)
                Dim seen As New List(Of String)
                Steps(answer, Choose(True), PickFolder(target), Confirm(seen))
                MenuItem(agent, "m_mnuBackup").PerformClick()
                Dim saved As String = Path.Combine(target, "Backup Belleno")
                Assert.True(File.Exists(Path.Combine(saved, "login.mrec")))
                ' In the folder the files are encrypted with the PIN.
                Dim text As String = ""
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(saved, "identita.mdat"), PIN))
                Assert.Equal(IDENTITA, text)

                LoseMacros(dir)
                Steps(answer, Choose(True), PickFolder(saved), Confirm(seen))
                MenuItem(agent, "m_mnuRestore").PerformClick()

                ' A folder has no server counts to show.
                Assert.Contains("|False|", seen(1))
                AssertMacrosBack(dir)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RestoreFromAnOldFolderWhoseIdentityDoesNotDecryptKeepsTheIdentity()
        Dim dir As String = NewFolder()
        Dim saved As String = Path.Combine(NewFolder(), "Backup Belleno")
        Directory.CreateDirectory(saved)
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = PIN
            answer.Pin = PIN
            Dim agent As CBelleno = NewAgent(dir)
            Try
                AddMacros(dir)
                ' A backup of an older version made before the PIN was changed: the list plain, the
                ' identity in the old format with the PIN of then.
                File.Copy(Path.Combine(dir, "macro.dat"), Path.Combine(saved, "macro.dat"))
                Dim chiaro As String = Path.Combine(NewFolder(), "identita.xml")
                File.WriteAllText(chiaro, IDENTITA)
                Assert.Equal(0, mySecurity.EncFile("1357", chiaro, Path.Combine(saved, "identita.dat"), Crypter.CryptAlgorithms.Rijndael))
                Dim seen As New List(Of String)
                Steps(answer, Choose(True), PickFolder(saved), Confirm(seen))
                MenuItem(agent, "m_mnuRestore").PerformClick()

                Dim text As String = ""
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(text, Path.Combine(dir, "identita.mdat"), main.mnkCertificato.EncryptedKey(PIN)))
                Assert.Equal(IDENTITA, text)
                Assert.Equal(2, main.macros.NumeroMacro)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RestoreWhenTheServerHasNoBackupKeepsTheMacros()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            ' The stand-in keeps backups beside the updates folder; the empty serial and e-mail
            ' (no certificate here) start with none.
            Dim kept As String = Path.Combine(Path.GetDirectoryName(server.UpdatesFolder), "FileSyn", "_")
            If Directory.Exists(kept) Then Directory.Delete(kept, True)
            answer.NewPin = PIN
            answer.Pin = PIN
            Dim agent As CBelleno = NewAgent(dir)
            Try
                AddMacros(dir)
                Dim shown As String = ""
                Steps(answer, Choose(False), [Step](Of frmBackupRestore)(Sub(f)
                                                                             shown = f.lblInfo.Text & "|" & f.btnOk.Enabled & "|" & f.lblDataUltimoBackup.Text
                                                                             f.btnAnnulla.PerformClick()
                                                                         End Sub))
                MenuItem(agent, "m_mnuRestore").PerformClick()

                Assert.Equal(main.frm_Restore_NoMacro & "|False|" & main.frm_Backup_DataUltimoBackup & " " & main.frm_Backup_NoBackup, shown)
                Assert.False(server.Received("StopRestore"))
                Assert.DoesNotContain(answer.Seen, Function(s) s.Contains(": "))
                Assert.Equal(2, main.macros.NumeroMacro)
                Assert.True(File.Exists(Path.Combine(dir, "login.mrec")))
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BackupWhenTheServerCannotBeReachedShowsTheConnectionError()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = PIN
            answer.Pin = PIN
            Dim agent As CBelleno = NewAgent(dir)
            Try
                AddMacros(dir)
                Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                probe.Start()
                Dim closed As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
                probe.Stop()
                Global.Belleno.My.MySettings.Default("Belleno_wsMacro_FileSyn") = "http://127.0.0.1:" & closed & "/"
                Dim shown As String = ""
                Steps(answer, Choose(False), [Step](Of frmErrorBackup)(Sub(f)
                                                                           shown = f.lblErrorText.Text & "|" & f.lnkHTTPS.Visible
                                                                           f.Close()
                                                                       End Sub))
                MenuItem(agent, "m_mnuBackup").PerformClick()

                Assert.Equal(main.frm_backup_msg_err_70 & "|True", shown)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

End Class
