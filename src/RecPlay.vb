Imports System.IO
Imports System.Runtime.InteropServices
Imports Belleno.Win32

''' <summary>
''' Registra e riproduce tastiera e mouse con gli hook journal di Windows (WH_JOURNALRECORD,
''' WH_JOURNALPLAYBACK). La registrazione scrive ogni EVENTMSG nello stream dato, 20 byte a
''' evento (message, paramL, paramH, time, hwnd come Int32); la riproduzione rilegge lo stesso
''' formato. Gli hook journal chiamano la procedura sul thread che li ha installati, attraverso i
''' suoi messaggi: quel thread deve continuare a elaborarli.
''' </summary>
Public Class RecPlay
    Implements IMessageFilter

    Private Const HC_ACTION As Integer = 0
    Private Const HC_GETNEXT As Integer = 1
    Private Const HC_SKIP As Integer = 2
    ''' <summary>
    ''' Windows toglie da sé gli hook journal (Ctrl+Esc, Ctrl+Alt+Canc) e lo annuncia al thread con
    ''' questo messaggio, senza finestra.
    ''' </summary>
    Private Const WM_CANCELJOURNAL As Integer = &H4B
    Private Const EVENT_SIZE As Integer = 20

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Moltiplica le pause registrate tra un evento e il successivo (configMnk.SpeedFactor: 0
    ''' veloce, senza pause; 1 normale; 2 lento).
    ''' </summary>
    Public SloMoFactor As Integer

    Private m_hook As IntPtr = IntPtr.Zero
    ' Il delegato resta referenziato finché Windows lo chiama.
    Private m_proc As Hooking.HookProc
    Private m_recording As Boolean
    Private m_output As Stream
    Private m_events As List(Of Hook.typEventMsg)
    Private m_next As Integer
    Private m_delayGiven As Boolean

    ''' <summary>
    ''' Registra o riproduce.
    ''' </summary>
    Public Function IsBusy() As Boolean
        Return m_hook <> IntPtr.Zero
    End Function

    Public Function IsRecording() As Boolean
        Return IsBusy() AndAlso m_recording
    End Function

    ''' <summary>
    ''' Avvia la registrazione in output; False se è già occupato o Windows rifiuta l'hook.
    ''' </summary>
    Public Function StartRec(ByVal output As Stream) As Boolean
        If IsBusy() Then Return False
        m_output = output
        m_recording = True
        Return Install(Hooking.HookType.WH_JOURNALRECORD, AddressOf RecordProc)
    End Function

    ''' <summary>
    ''' Termina la registrazione; quanto registrato resta nello stream.
    ''' </summary>
    Public Sub StopRec()
        If IsRecording() Then Uninstall()
    End Sub

    ''' <summary>
    ''' Termina la registrazione e svuota lo stream.
    ''' </summary>
    Public Sub AbortRec()
        If IsRecording() Then
            Uninstall()
            m_output.SetLength(0)
        End If
    End Sub

    ''' <summary>
    ''' Avvia la riproduzione degli eventi letti da input; False se è occupato, se non c'è alcun
    ''' evento o Windows rifiuta l'hook. Finisce da sé dopo l'ultimo evento.
    ''' </summary>
    Public Function Play(ByVal input As Stream) As Boolean
        If IsBusy() Then Return False
        m_events = ReadEvents(input)
        If m_events.Count = 0 Then Return False
        m_next = 0
        m_delayGiven = False
        m_recording = False
        Return Install(Hooking.HookType.WH_JOURNALPLAYBACK, AddressOf PlaybackProc)
    End Function

    ''' <summary>
    ''' Interrompe la riproduzione. Una registrazione non è toccata: finisce con i suoi tasti.
    ''' </summary>
    Public Sub Halt()
        If IsBusy() AndAlso Not m_recording Then Uninstall()
    End Sub

    ''' <summary>
    ''' Millisecondi tra il primo e l'ultimo evento di una registrazione.
    ''' </summary>
    Public Shared Function Duration(ByVal recorded() As Byte) As Integer
        Dim events As List(Of Hook.typEventMsg) = ReadEvents(New MemoryStream(recorded))
        If events.Count = 0 Then Return 0
        Return events(events.Count - 1).time - events(0).time
    End Function

    Private Function Install(ByVal type As Hooking.HookType, ByVal proc As Hooking.HookProc) As Boolean
        m_proc = proc
        m_hook = Hooking.SetWindowsHookEx(type, m_proc, Marshal.GetHINSTANCE(GetType(RecPlay).Module), 0)
        If m_hook = IntPtr.Zero Then
            log.Error("Hook journal " & type.ToString & " non installato: " & Marshal.GetLastWin32Error())
            Return False
        End If
        Application.AddMessageFilter(Me)
        Return True
    End Function

    Private Sub Uninstall()
        Hooking.UnhookWindowsHookEx(m_hook)
        m_hook = IntPtr.Zero
        Application.RemoveMessageFilter(Me)
    End Sub

    Private Function RecordProc(ByVal code As Int32, ByVal wParam As Int32, ByVal lParam As IntPtr) As Int32
        Try
            If code < 0 Then Return Hooking.CallNextHookEx(m_hook, code, wParam, lParam)
            If code = HC_ACTION Then
                Dim ev As Hook.typEventMsg = CType(Marshal.PtrToStructure(lParam, GetType(Hook.typEventMsg)), Hook.typEventMsg)
                Dim w As New BinaryWriter(m_output)
                w.Write(ev.message)
                w.Write(ev.paramL)
                w.Write(ev.paramH)
                w.Write(ev.time)
                w.Write(ev.hwnd)
                w.Flush()
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' HC_GETNEXT chiede l'evento corrente (anche più volte): la pausa registrata prima di esso,
    ''' per SloMoFactor, è data solo alla prima richiesta. HC_SKIP passa al successivo e dopo
    ''' l'ultimo toglie l'hook.
    ''' </summary>
    Private Function PlaybackProc(ByVal code As Int32, ByVal wParam As Int32, ByVal lParam As IntPtr) As Int32
        Try
            If code < 0 Then Return Hooking.CallNextHookEx(m_hook, code, wParam, lParam)
            Select Case code
                Case HC_GETNEXT
                    Dim ev As Hook.typEventMsg = m_events(m_next)
                    Dim delay As Integer = 0
                    If Not m_delayGiven AndAlso m_next > 0 Then delay = Math.Max(0, (ev.time - m_events(m_next - 1).time) * SloMoFactor)
                    m_delayGiven = True
                    ev.time = Environment.TickCount
                    Marshal.StructureToPtr(ev, lParam, False)
                    Return delay
                Case HC_SKIP
                    m_next += 1
                    m_delayGiven = False
                    If m_next >= m_events.Count Then Uninstall()
            End Select
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Uninstall()
        End Try
        Return 0
    End Function

    Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg = WM_CANCELJOURNAL AndAlso IsBusy() Then
            ' L'hook non c'è più: resta solo da dirlo.
            log.Info("Hook journal tolto da Windows")
            m_hook = IntPtr.Zero
            Application.RemoveMessageFilter(Me)
        End If
        Return False
    End Function

    Private Shared Function ReadEvents(ByVal input As Stream) As List(Of Hook.typEventMsg)
        Dim events As New List(Of Hook.typEventMsg)
        Dim r As New BinaryReader(input)
        While input.Length - input.Position >= EVENT_SIZE
            Dim ev As Hook.typEventMsg
            ev.message = r.ReadInt32()
            ev.paramL = r.ReadInt32()
            ev.paramH = r.ReadInt32()
            ev.time = r.ReadInt32()
            ev.hwnd = r.ReadInt32()
            events.Add(ev)
        End While
        Return events
    End Function
End Class
