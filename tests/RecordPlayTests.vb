Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Xunit

''' <summary>
''' Recording and playing logins. No journal hook ever fires here and no window is in the
''' foreground, so a test gives what Windows would: the recorded window and its events, or the
''' playback hook's calls.
''' </summary>
Public Class RecordPlayTests

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function Field(ByVal agent As CBelleno, ByVal name As String) As FieldInfo
        Return GetType(CBelleno).GetField(name, Flags)
    End Function

    ' A registered hot key pressed: WM_HOTKEY with its atom reaches the agent's window.
    Private Shared Sub PressHotKey(ByVal agent As CBelleno, ByVal name As String)
        Dim atom As IntPtr = IntPtr.Zero
        For Each hk As HotKey In CType(Field(agent, "m_hotKeys").GetValue(agent), HotKeyCollection)
            If hk.Name = name Then atom = hk.AtomId
        Next
        Assert.NotEqual(IntPtr.Zero, atom)
        GetType(CBelleno).GetMethod("WndProc", Flags).Invoke(agent, New Object() {Message.Create(agent.Handle, &H312, atom, IntPtr.Zero)})
    End Sub

    ' Journal records (message, paramL, paramH, time, hwnd) for (message, time) pairs.
    Private Shared Function Events(ByVal ParamArray messageTime() As Integer) As Byte()
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        For i As Integer = 0 To messageTime.Length - 1 Step 2
            w.Write(messageTime(i))
            w.Write(&H41)
            w.Write(&H1E)
            w.Write(messageTime(i + 1))
            w.Write(0)
        Next
        Return ms.ToArray()
    End Function

    Private Shared Function LoginWindow(ByVal caption As String) As ActiveProcess
        Dim p As New ActiveProcess
        p.applicationName = "notepad"
        p.fileName = "C:\Windows\notepad.exe"
        p.fileSize = 4096
        p.fileMD5 = "0cc175b9c0f1b6a831c399e269772661"
        p.windowClassName = "Notepad"
        p.windowCaption = caption
        p.windowXPosition = 40
        p.windowYPosition = 30
        p.windowXDim = 640
        p.windowYDim = 480
        Return p
    End Function

    ' What StartRecord would have set up on Windows, and the journal hook's writes.
    Private Shared Sub Record(ByVal agent As CBelleno, ByVal window As ActiveProcess, ByVal recorded() As Byte)
        Dim stream As New MemoryStream()
        Field(agent, "m_recProcess").SetValue(agent, window)
        Field(agent, "m_recStream").SetValue(agent, stream)
        Dim rp As RecPlay = CType(Member(agent, "RecPlay1"), RecPlay)
        Assert.True(rp.StartRec(stream))
        stream.Write(recorded, 0, recorded.Length)
        Assert.True(rp.IsRecording)
    End Sub

    ' frmDialogRec and frmWarningRec: the wizard step, then the name and Fine.
    Private Shared Function Names(ByVal name As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   CType(f.Controls("btnWizard"), Button).PerformClick()
                   f.Controls("txtNomeMacro").Text = name
                   CType(f.Controls("btnFine"), Button).PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub StopRecordSavesTheNamedRecordingAsAnEncryptedMacro()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            answer.Pin = "2468"
            Dim agent As CBelleno = NewAgent(dir)
            Try
                Dim rp As RecPlay = CType(Member(agent, "RecPlay1"), RecPlay)
                ' No window is in the foreground here: START_RECORD records nothing.
                PressHotKey(agent, "START_RECORD")
                Assert.False(rp.IsBusy)

                Dim key As String = main.mnkCertificato.EncryptedKey("2468")
                Dim posta() As Byte = Events(WM_KEYDOWN, 1000, WM_KEYUP, 3500)
                Record(agent, LoginWindow("Accesso"), posta)
                answer.CustomFor = GetType(frmDialogRec)
                answer.Custom = Names("Posta")
                PressHotKey(agent, "STOP_RECORD")
                Assert.False(rp.IsBusy)

                Dim macro As CMacro = main.macros.ListaMacro(0)
                Assert.Equal("Posta", macro.MacroName)
                Assert.Equal("notepad", macro.ApplicationName)
                Assert.Equal("Notepad", macro.WindowsClassName)
                Assert.Equal("Accesso", macro.WindowCaption)
                Assert.Equal("C:\Windows\notepad.exe", macro.FileName)
                Assert.Equal("0cc175b9c0f1b6a831c399e269772661", macro.MD5)
                Assert.Equal(640, macro.WindowXDim)
                Assert.EndsWith(".mrec", macro.MacroFileName)
                Dim file As String = Path.Combine(dir, macro.MacroFileName)
                Assert.NotEqual(posta, System.IO.File.ReadAllBytes(file))
                Dim bytes As Byte() = Nothing
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInByte(bytes, file, key))
                Assert.Equal(posta, bytes)
                ' The new login is watched at once, as done.
                Dim procs As ActiveProcess() = CType(Field(agent, "m_mnkProcesses").GetValue(agent), ActiveProcess())
                Assert.Equal("Posta", procs(procs.Length - 1).macroName)
                Assert.True(procs(procs.Length - 1).loginDone)

                ' A recording shorter than two seconds asks through frmWarningRec.
                Dim banca() As Byte = Events(WM_KEYDOWN, 1000, WM_KEYUP, 1500)
                Record(agent, LoginWindow("Banca"), banca)
                answer.CustomFor = GetType(frmWarningRec)
                answer.Custom = Names("Banca")
                PressHotKey(agent, "STOP_RECORD")

                Dim saved As New CMacroCollection(dir & "\macro.dat", "2468")
                Assert.Equal(2, saved.NumeroMacro)
                Assert.Equal("Posta", saved.ListaMacro(0).MacroName)
                Assert.Equal(macro.MacroFileName, saved.ListaMacro(0).MacroFileName)
                Assert.Equal("Banca", saved.ListaMacro(1).MacroName)
                Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInByte(bytes, Path.Combine(dir, saved.ListaMacro(1).MacroFileName), key))
                Assert.Equal(banca, bytes)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    ' An old toolbar list (tb.dat) in its own structure, encrypted with the PIN as the old
    ' program did. The converter reads the macros from the root's second child on.
    Private Shared Sub OldToolbarList(ByVal dir As String, ByVal pin As String)
        Dim plain As String = Path.Combine(dir, "vecchio.xml")
        System.IO.File.WriteAllText(plain, "<?xml version=""1.0""?><Macros><!-- Belleno --><Macro>" &
            "<AppName>iexplorer</AppName><MacroFileName>banca.mnk</MacroFileName><MacroName>Banca</MacroName>" &
            "<MacroTime>2008-03-14 15:30:00</MacroTime><Notes>conto</Notes><URL>https://banca.example/login</URL>" &
            "<WindowCaption>Banca - Login</WindowCaption><WindowClassName>IEFrame</WindowClassName><WindowStatus>0</WindowStatus>" &
            "<WindowXDim>800</WindowXDim><WindowXPosition>0</WindowXPosition><WindowYDim>600</WindowYDim><WindowYPosition>0</WindowYPosition>" &
            "</Macro></Macros>")
        Assert.Equal(0, mySecurity.EncFile(pin, plain, Path.Combine(dir, "tb.dat"), Crypter.CryptAlgorithms.Rijndael))
        System.IO.File.Delete(plain)
    End Sub

    <Fact>
    Public Sub OldToolbarListIsAddedToTheSavedMacros()
        Dim dir As String = NewFolder()
        main.macroFilePath = dir & "\"
        System.IO.File.WriteAllText(Path.Combine(dir, "posta.mrec"), "x")
        System.IO.File.WriteAllText(Path.Combine(dir, "banca.mmnk"), "x")
        Dim macro As New CMacro
        macro.ApplicationName = "notepad"
        macro.MacroName = "Posta"
        macro.MacroFileName = "posta.mrec"
        Assert.Equal(1, New CMacroCollection(dir & "\macro.dat", "").Add(macro))
        OldToolbarList(dir, "2468")

        Dim macros As New CMacroCollection(dir & "\macro.dat", "2468")
        Assert.Equal(New String() {"Posta", "Banca"}, macros.ListaMacro.Select(Function(m) m.MacroName).ToArray())
        Assert.Equal("banca.mmnk", macros.ListaMacro(1).MacroFileName)
        Assert.Equal("https://banca.example/login", macros.ListaMacro(1).URL)
        Assert.Equal(0L, macros.ListaMacro(1).FileSize)
        Assert.False(System.IO.File.Exists(Path.Combine(dir, "tb.dat")))

        ' Where the new list cannot be written the old one stays for the next start.
        Dim altra As String = NewFolder()
        main.macroFilePath = altra & "\"
        Directory.CreateDirectory(Path.Combine(altra, "macro.dat"))
        OldToolbarList(altra, "2468")
        Dim nonScritte As New CMacroCollection(altra & "\macro.dat", "2468")
        Assert.True(System.IO.File.Exists(Path.Combine(altra, "tb.dat")))
    End Sub

    <Fact>
    Public Sub AutoLoginPlaysTheStoredRecordingWithItsPauses()
        Dim dir As String = NewFolder()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            answer.Pin = "2468"
            Dim agent As CBelleno = NewAgent(dir)
            Try
                Belleno.Cryptography.Utility.EncByteInFile(Events(WM_KEYDOWN, 1000, WM_KEYUP, 1400), Path.Combine(dir, "login.mrec"), main.mnkCertificato.EncryptedKey("2468"))
                Dim macro As New CMacro
                macro.ApplicationName = "notepad"
                macro.WindowsClassName = "Notepad"
                macro.WindowCaption = "Accesso"
                macro.MacroFileName = "login.mrec"
                macro.MacroName = "Posta"
                main.macros.Add(macro)
                Assert.True(agent.LoadMapProcess())
                Dim rp As RecPlay = CType(Member(agent, "RecPlay1"), RecPlay)
                rp.SloMoFactor = 2

                ' Windows' side of the journal playback hook while AutoLogin waits for the end.
                Dim proc As MethodInfo = GetType(RecPlay).GetMethod("PlaybackProc", Flags)
                Dim buffer As IntPtr = Marshal.AllocHGlobal(20)
                Dim seen As New List(Of Integer)
                Dim ticks As Integer = 0
                Dim windows As New Timer()
                windows.Interval = 50
                AddHandler windows.Tick, Sub()
                                             ticks += 1
                                             If ticks > 200 Then rp.Halt()
                                             If Not rp.IsBusy OrElse seen.Count > 0 Then Return
                                             seen.Add(CInt(proc.Invoke(rp, New Object() {1, 0, buffer})))
                                             seen.Add(Marshal.ReadInt32(buffer, 0))
                                             proc.Invoke(rp, New Object() {2, 0, IntPtr.Zero})
                                             seen.Add(CInt(proc.Invoke(rp, New Object() {1, 0, buffer})))
                                             seen.Add(CInt(proc.Invoke(rp, New Object() {1, 0, buffer})))
                                             seen.Add(Marshal.ReadInt32(buffer, 0))
                                             proc.Invoke(rp, New Object() {2, 0, IntPtr.Zero})
                                         End Sub
                windows.Start()
                GetType(CBelleno).GetMethod("AutoLogin", Flags).Invoke(agent, New Object() {0})
                windows.Stop()
                Marshal.FreeHGlobal(buffer)

                ' First event at once, the second after its recorded 400 ms times two (asked
                ' again, at once); after the last the player is done.
                Assert.Equal(New List(Of Integer) From {0, WM_KEYDOWN, 800, 0, WM_KEYUP}, seen)
                Assert.False(rp.IsBusy)
                Assert.True(agent.PlayIsEnded)
                Assert.True(CType(Field(agent, "m_mnkProcesses").GetValue(agent), ActiveProcess())(0).loginDone)
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FoundMacrosMatchesTheWindowByClassCaptionAndUrl()
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(NewFolder())
            Try
                For Each m As String() In {New String() {"notepad", "Notepad", "Accesso", "", "Posta"},
                                          New String() {"notepad", "Notepad", "Altro", "", "Altro"},
                                          New String() {"iexplore", "IEFrame", "Banca - Login", "https://banca.example/login", "Banca"},
                                          New String() {"notepad", "Notepad", "Accesso", "", "Posta 2"},
                                          New String() {"iexplore", "IEFrame", "Banca - Login", "https://altro.example/", "Altro sito"},
                                          New String() {"wordpad", "Notepad", "Accesso", "", "Wordpad"}}
                    Dim macro As New CMacro
                    macro.ApplicationName = m(0)
                    macro.WindowsClassName = m(1)
                    macro.WindowCaption = m(2)
                    macro.URL = m(3)
                    macro.MacroName = m(4)
                    macro.MacroFileName = m(4) & ".mrec"
                    main.macros.Add(macro)
                Next
                agent.LoadMapProcess()
                Dim procs As ActiveProcess() = CType(Field(agent, "m_mnkProcesses").GetValue(agent), ActiveProcess())
                Dim found As MethodInfo = GetType(CBelleno).GetMethod("FoundMacros", Flags)

                Dim notepad As New EnumWindowsItem
                notepad.Handle = New IntPtr(77)
                notepad.ApplicationName = "notepad"
                notepad.ClassName = "Notepad"
                notepad.Caption = "Accesso"
                Dim indici As New ArrayList, nomi As New ArrayList
                found.Invoke(agent, New Object() {notepad, 1, indici, nomi})
                Assert.Equal(New Object() {0, 3}, indici.ToArray())
                Assert.Equal(New Object() {"Posta", "Posta 2"}, nomi.ToArray())
                Assert.Equal(77L, procs(3).windowHandle)

                ' Internet Explorer: the URL counts, not the title.
                Dim ie As New EnumWindowsItem
                ie.ApplicationName = "iexplore"
                ie.ClassName = "IEFrame"
                ie.Caption = "Banca - Benvenuto"
                ie.URL = "https://banca.example/login"
                indici.Clear()
                nomi.Clear()
                found.Invoke(agent, New Object() {ie, 3, indici, nomi})
                Assert.Equal(New Object() {"Banca"}, nomi.ToArray())

                ' A login done is not offered again; with no window open here AutoCheck makes it
                ' to do again and finds nothing in the foreground.
                procs(3).loginDone = True
                indici.Clear()
                nomi.Clear()
                found.Invoke(agent, New Object() {notepad, 1, indici, nomi})
                Assert.Equal(New Object() {0}, indici.ToArray())
                Dim args As Object() = {Nothing}
                Assert.Equal(0, GetType(CBelleno).GetMethod("AutoCheck", Flags).Invoke(agent, args))
                Assert.False(procs(3).loginDone)

                ' The chooser gives the index of the login picked, not its place in the list.
                answer.CustomFor = GetType(frmSceltaMacro)
                answer.Custom = Function(f As Form)
                                    CType(f.Controls("lstMacro"), ListBox).SelectedIndex = 1
                                    CType(f.Controls("btnOk"), Button).PerformClick()
                                    Return True
                                End Function
                Using frm As New frmSceltaMacro
                    frm.ListaIndiciMacro = New ArrayList From {2, 4}
                    frm.ListaNomiMacro = New ArrayList From {"Banca", "Altro sito"}
                    Assert.Equal(DialogResult.OK, frm.ShowDialog())
                    Assert.Equal(4, frm.IndexMacro)
                End Using
            Finally
                StopAgent(agent)
            End Try
        End Using
    End Sub
End Class
