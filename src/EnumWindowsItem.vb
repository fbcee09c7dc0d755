Imports System.Runtime.InteropServices
Imports System.Text
Imports Belleno.Win32

''' <summary>
''' Una finestra principale del desktop come la vede il riconoscimento dei login: classe,
''' titolo, URL (solo per le finestre di Internet Explorer, classe "IEFrame"), processo e
''' programma, posizione, dimensioni e stato, letti quando l'oggetto è creato.
''' </summary>
Public Class EnumWindowsItem
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Private Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Integer
    Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Integer
    Private Declare Auto Function GetWindowText Lib "user32" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
    Private Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As IntPtr) As Integer
    Private Declare Function IsIconic Lib "user32" (ByVal hWnd As IntPtr) As Integer
    Private Declare Function IsZoomed Lib "user32" (ByVal hWnd As IntPtr) As Integer
    Private Declare Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Integer
    Private Declare Function MoveWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Handle As IntPtr
    Public ClassName As String = ""
    Public Caption As String = ""
    Public URL As String = ""
    ''' <summary>
    ''' Nome del processo (senza ".exe") e percorso del suo eseguibile.
    ''' </summary>
    Public ApplicationName As String = ""
    Public FileName As String = ""
    Public ProcessId As Integer
    Public Left, Top, Width, Height As Integer
    Public Status As FormWindowState = FormWindowState.Normal

    ''' <summary>
    ''' La finestra hWnd; Nothing per 0.
    ''' </summary>
    Public Shared Function FromHandle(ByVal hWnd As IntPtr) As EnumWindowsItem
        If hWnd = IntPtr.Zero Then Return Nothing
        Dim item As New EnumWindowsItem
        item.Handle = hWnd
        Dim sb As New StringBuilder(512)
        WindowsManagement.GetClassName(hWnd, sb, sb.Capacity)
        item.ClassName = sb.ToString
        sb = New StringBuilder(512)
        GetWindowText(hWnd, sb, sb.Capacity)
        item.Caption = sb.ToString
        If item.ClassName.Equals("IEFrame") Then item.URL = IE.IEUrl.GetURL(hWnd.ToInt32)
        Dim r As RECT
        If GetWindowRect(hWnd, r) <> 0 Then
            item.Left = r.Left
            item.Top = r.Top
            item.Width = r.Right - r.Left
            item.Height = r.Bottom - r.Top
        End If
        If IsIconic(hWnd) <> 0 Then
            item.Status = FormWindowState.Minimized
        ElseIf IsZoomed(hWnd) <> 0 Then
            item.Status = FormWindowState.Maximized
        End If
        Dim pid As IntPtr = IntPtr.Zero
        Hooking.GetWindowThreadProcessId(hWnd, pid)
        item.ProcessId = pid.ToInt32
        Try
            Using p As Process = Process.GetProcessById(item.ProcessId)
                item.ApplicationName = p.ProcessName
                item.FileName = p.MainModule.FileName
            End Using
        Catch ex As Exception
            ' Processo già chiuso o non leggibile (di un altro utente): restano i campi vuoti.
            log.Debug("Processo " & item.ProcessId & " non letto: " & ex.Message)
        End Try
        Return item
    End Function

    ''' <summary>
    ''' Le finestre principali visibili, nell'ordine di Windows (dall'alto in basso).
    ''' </summary>
    Public Shared Function TopLevelWindows() As List(Of EnumWindowsItem)
        Dim found As New List(Of IntPtr)
        EnumWindows(Function(h As IntPtr, l As IntPtr)
                        If IsWindowVisible(h) <> 0 Then found.Add(h)
                        Return 1
                    End Function, IntPtr.Zero)
        Dim items As New List(Of EnumWindowsItem)
        For Each h As IntPtr In found
            items.Add(FromHandle(h))
        Next
        Return items
    End Function

    ''' <summary>
    ''' Sposta e ridimensiona la finestra (coordinate dello schermo).
    ''' </summary>
    Public Sub MoveTo(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        MoveWindow(Handle, x, y, w, h, 1)
    End Sub
End Class
