Imports System.IO
Imports Belleno.Win32

Partial Public Class CBelleno
    Inherits System.Windows.Forms.Form

#Region " REGISTRAZIONE E RIPRODUZIONE DEI LOGIN "

    ''' <summary>
    ''' Una registrazione più breve (in millisecondi, dal primo all'ultimo evento) chiede il
    ''' salvataggio con frmWarningRec (potrebbe non funzionare) invece che con frmDialogRec.
    ''' </summary>
    Private Const MIN_REC_TIME As Integer = 2000

    ' La finestra in primo piano all'inizio della registrazione, e lo stream che RecPlay1 riempie.
    Private m_recProcess As ActiveProcess
    Private m_recStream As MemoryStream

    ''' <summary>
    ''' Registra il login nella finestra in primo piano (quella cliccata nella forzatura). Le
    ''' finestre di questo programma, o nessuna finestra, non si registrano. I timer di controllo
    ''' ripartono: AutoCheck non trova nulla finché RecPlay1 è occupato.
    ''' </summary>
    Private Sub StartRecord()
        Try
            Dim wnd As EnumWindowsItem = EnumWindowsItem.FromHandle(New IntPtr(WindowsManagement.GetForegroundWindow()))
            If wnd Is Nothing OrElse wnd.ProcessId = Process.GetCurrentProcess().Id Then
                ShowTrayError(frm_Agent_bln_rec_forbidden_title, frm_Agent_bln_rec_forbidden_msg)
                EndForcing()
                Exit Sub
            End If

            m_recProcess = NewActiveProcess(wnd)
            m_recStream = New MemoryStream()
            If Not RecPlay1.StartRec(m_recStream) Then
                ShowTrayError(frm_Agent_bln_rec_busy_title, frm_Agent_bln_rec_busy_msg)
                EndForcing()
                Exit Sub
            End If

            m_mnkIcon.Icon = iconRec
            ShowTrayInfo(frm_Agent_bln_rec_start_title, frm_Agent_bln_rec_start_msg & vbCrLf & frm_agent_bln_rec_start_msg2)
            m_timerRecAbort.Start()
            If configMnk.WarningRec Then m_timerRecWarning.Start()
            StartTimers()
        Catch ex As Exception
            log.Error("#101# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Ferma la registrazione e, se l'utente le dà un nome (frmDialogRec, o frmWarningRec se è
    ''' più breve di MIN_REC_TIME), la salva cifrata come .mrec nella cartella delle macro e la
    ''' aggiunge a macro.dat e ai processi controllati, già come login fatto.
    ''' </summary>
    Private Sub StopRecord()
        Try
            RecPlay1.StopRec()
            m_timerRecAbort.Stop()
            m_timerRecWarning.Stop()
            If m_forzatura = TIPO_FORZATURA.REGISTRAZIONE_IN_CORSO Then RegisterESCKey(False)
            m_mnkIcon.Icon = iconDefault

            Dim recorded() As Byte = m_recStream.ToArray()
            m_recStream = Nothing
            If recorded.Length = 0 Then
                ShowTrayInfo(frm_Agent_bln_rec_abort_title, frm_Agent_bln_rec_abort_msg)
                Exit Sub
            End If

            ' Il nome proposto è il titolo della finestra; un nome già usato si chiede di nuovo.
            main.activeLabel = m_recProcess.windowCaption
            Dim nome As String
            Do
                main.blnSalvaRegistrazione = False
                If RecPlay.Duration(recorded) >= MIN_REC_TIME Then
                    Using frm As New frmDialogRec
                        frm.ShowDialog()
                    End Using
                Else
                    Using frm As New frmWarningRec
                        frm.ShowDialog()
                    End Using
                End If
                nome = main.activeLabel
                If Not main.blnSalvaRegistrazione OrElse nome = "" OrElse Not macros.IsPresent(nome) Then Exit Do
                MsgBox(frm_Agent_msg_NomeMacroPresente1 & nome & frm_Agent_msg_NomeMacroPresente2, MsgBoxStyle.Exclamation, strProductName)
            Loop

            If Not main.blnSalvaRegistrazione OrElse nome = "" OrElse myCPin.CheckPin(nome) <> CPin.PIN_OK Then
                ShowTrayInfo(frm_Agent_bln_rec_abort_title, frm_Agent_bln_rec_abort_msg)
                Exit Sub
            End If

            Dim macroFile As String = Guid.NewGuid().ToString("N") & ".mrec"
            If EncByteInFile(recorded, m_macroPath & "\" & macroFile, mnkCertificato.EncryptedKey(myCPin.PIN)) <> 0 Then
                log.Error("Registrazione non salvata: " & macroFile)
                Exit Sub
            End If

            Dim macro As New CMacro
            macro.ApplicationName = m_recProcess.applicationName
            macro.FileName = m_recProcess.fileName
            macro.FileSize = m_recProcess.fileSize
            macro.MD5 = m_recProcess.fileMD5
            macro.WindowsClassName = m_recProcess.windowClassName
            macro.WindowCaption = m_recProcess.windowCaption
            macro.WindowXPosition = m_recProcess.windowXPosition
            macro.WindowYPosition = m_recProcess.windowYPosition
            macro.WindowXDim = m_recProcess.windowXDim
            macro.WindowYDim = m_recProcess.windowYDim
            macro.WindowStatus = CInt(m_recProcess.windowStatus)
            macro.URL = m_recProcess.URL
            macro.MacroFileName = macroFile
            macro.MacroName = nome
            If macros.Add(macro) <= 0 Then
                log.Error("Macro non aggiunta a " & FILE_XML_MACRO & ": " & nome)
                Exit Sub
            End If

            m_recProcess.MacroFileName = m_macroPath & "\" & macroFile
            m_recProcess.macroName = nome
            m_recProcess.loginDone = True
            ReMapProcess(m_recProcess)
        Catch ex As Exception
            log.Error("#102# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        Finally
            StartTimers()
        End Try
    End Sub

    ''' <summary>
    ''' Esegue il login m_mnkProcesses(index) (-1: nessuno): chiede il PIN, decifra il suo .mrec e
    ''' lo fa riprodurre a RecPlay1 sulla sua finestra, messa dove e grande come alla
    ''' registrazione. Aspetta la fine elaborando i messaggi, perché la riproduzione passa per
    ''' essi, come il tasto HALT che la interrompe. Il login conta come fatto anche se il PIN è
    ''' rifiutato, così non si richiede a ogni controllo.
    ''' </summary>
    Private Sub AutoLogin(ByVal index As Integer)
        Try
            If m_mnkProcesses Is Nothing OrElse index < 0 OrElse index >= m_mnkProcesses.Length Then Exit Sub
            If RecPlay1.IsBusy Then
                ShowTrayInfo(frm_Agent_bln_rec_busy_title, frm_Agent_bln_rec_busy_msg)
                Exit Sub
            End If

            Dim proc As ActiveProcess = m_mnkProcesses(index)
            proc.loginDone = True
            If myCPin.CheckPin(proc.macroName) <> CPin.PIN_OK Then Exit Sub

            Dim recorded() As Byte = Nothing
            If DecFileInByte(recorded, proc.MacroFileName, mnkCertificato.EncryptedKey(myCPin.PIN)) <> 0 Then
                log.Error("Registrazione non leggibile: " & proc.MacroFileName)
                Exit Sub
            End If

            Dim wnd As EnumWindowsItem = EnumWindowsItem.FromHandle(New IntPtr(proc.windowHandle))
            If Not wnd Is Nothing Then
                Utility.ForceForegroundWindow(wnd.Handle)
                If proc.windowXDim > 0 AndAlso wnd.Status = FormWindowState.Normal Then
                    wnd.MoveTo(CInt(proc.windowXPosition), CInt(proc.windowYPosition), CInt(proc.windowXDim), CInt(proc.windowYDim))
                End If
            End If

            m_playIsEnded = False
            m_mnkIcon.Icon = iconPlay
            If RecPlay1.Play(New MemoryStream(recorded)) Then
                Do While RecPlay1.IsBusy
                    Application.DoEvents()
                    Threading.Thread.Sleep(10)
                Loop
            End If
            m_mnkIcon.Icon = iconDefault
            m_playIsEnded = True
        Catch ex As Exception
            log.Error("#103# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Controllo periodico. Un login fatto torna da fare quando nessuna finestra aperta
    ''' corrisponde più alla sua macro. Restituisce 1 + l'indice della prima macro da eseguire
    ''' per la finestra in primo piano (in wnd), 0 se non ce n'è o RecPlay1 è occupato.
    ''' </summary>
    Private Function AutoCheck(ByRef wnd As EnumWindowsItem) As Integer
        Try
            If m_mnkProcesses Is Nothing OrElse RecPlay1.IsBusy Then Return 0
            Dim windows As List(Of EnumWindowsItem) = EnumWindowsItem.TopLevelWindows()
            For Each p As ActiveProcess In m_mnkProcesses
                p.processPresent = windows.Exists(Function(w As EnumWindowsItem) WindowMatches(w, p))
                If Not p.processPresent Then p.loginDone = False
            Next

            Dim foreground As Integer = WindowsManagement.GetForegroundWindow()
            wnd = windows.Find(Function(w As EnumWindowsItem) w.Handle.ToInt64 = foreground)
            If wnd Is Nothing Then Return 0
            For i As Integer = 0 To m_mnkProcesses.Length - 1
                If Not m_mnkProcesses(i).loginDone AndAlso WindowMatches(wnd, m_mnkProcesses(i)) Then Return i + 1
            Next
        Catch ex As Exception
            log.Error("#104# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Le macro da fare per wnd, da quella che AutoCheck ha trovato (autoProc = 1 + indice) in
    ''' poi: indici in m_mnkProcesses e nomi. Ognuna prende la finestra su cui giocare.
    ''' </summary>
    Private Sub FoundMacros(ByVal wnd As EnumWindowsItem, ByVal autoProc As Integer, ByVal indici As ArrayList, ByVal nomi As ArrayList)
        Try
            If m_mnkProcesses Is Nothing OrElse wnd Is Nothing OrElse autoProc <= 0 Then Exit Sub
            For i As Integer = autoProc - 1 To m_mnkProcesses.Length - 1
                If Not m_mnkProcesses(i).loginDone AndAlso WindowMatches(wnd, m_mnkProcesses(i)) Then
                    m_mnkProcesses(i).windowHandle = wnd.Handle.ToInt64
                    indici.Add(i)
                    nomi.Add(m_mnkProcesses(i).macroName)
                End If
            Next
        Catch ex As Exception
            log.Error("#105# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Forza login: la prima macro da fare per la finestra in primo piano (la cliccata); -2 se
    ''' le sue macro sono tutte già fatte, -1 se non ne ha o non c'è finestra.
    ''' </summary>
    Private Function GetCurrentWinProcessIndex() As Integer
        Dim result As Integer = -1
        Try
            Dim wnd As EnumWindowsItem = EnumWindowsItem.FromHandle(New IntPtr(WindowsManagement.GetForegroundWindow()))
            If wnd Is Nothing OrElse m_mnkProcesses Is Nothing Then Return -1
            For i As Integer = 0 To m_mnkProcesses.Length - 1
                If WindowMatches(wnd, m_mnkProcesses(i)) Then
                    If Not m_mnkProcesses(i).loginDone Then
                        m_mnkProcesses(i).windowHandle = wnd.Handle.ToInt64
                        Return i
                    End If
                    result = -2
                End If
            Next
        Catch ex As Exception
            log.Error("#106# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' La regola di ReMapProcess: stesso programma e stessa classe di finestra, poi l'URL per
    ''' Internet Explorer ("IEFrame") e il titolo per le altre.
    ''' </summary>
    Private Shared Function WindowMatches(ByVal wnd As EnumWindowsItem, ByVal p As ActiveProcess) As Boolean
        If Not String.Equals(p.applicationName, wnd.ApplicationName) OrElse Not String.Equals(p.windowClassName, wnd.ClassName) Then Return False
        If wnd.ClassName.Equals("IEFrame") Then Return String.Equals(p.URL, wnd.URL)
        Return String.Equals(p.windowCaption, wnd.Caption)
    End Function

    Private Shared Function NewActiveProcess(ByVal wnd As EnumWindowsItem) As ActiveProcess
        Dim p As New ActiveProcess
        p.applicationName = wnd.ApplicationName
        p.fileName = wnd.FileName
        If File.Exists(wnd.FileName) Then
            p.fileSize = New FileInfo(wnd.FileName).Length
            p.fileMD5 = Global.Belleno.Cryptography.MD5.CalcoloMD5(wnd.FileName)
        End If
        p.windowClassName = wnd.ClassName
        p.windowCaption = wnd.Caption
        p.URL = wnd.URL
        p.windowXPosition = wnd.Left
        p.windowYPosition = wnd.Top
        p.windowXDim = wnd.Width
        p.windowYDim = wnd.Height
        p.windowStatus = wnd.Status
        p.windowHandle = wnd.Handle.ToInt64
        p.processPid = wnd.ProcessId
        p.regTime = Now
        Return p
    End Function

    ''' <summary>
    ''' Una registrazione forzata che non può partire chiude la forzatura come ESC.
    ''' </summary>
    Private Sub EndForcing()
        If m_forzatura = TIPO_FORZATURA.REGISTRAZIONE_IN_CORSO Then
            RegisterESCKey(False)
            m_forzatura = TIPO_FORZATURA.NESSUNA
        End If
        StartTimers()
    End Sub

#End Region

End Class
