Imports Belleno.Win32

''' <summary>
''' Un tasto di scelta rapida globale: nome, tasto e modificatori. AtomId è l'atomo sotto cui
''' HotKeyCollection lo registra, che torna in WParam del messaggio WM_HOTKEY.
''' </summary>
Public Class HotKey
    <Flags()> _
    Public Enum HotKeyModifiers As Integer
        MOD_ALT = 1
        MOD_CONTROL = 2
        MOD_SHIFT = 4
    End Enum

    Private ReadOnly m_name As String
    Private ReadOnly m_keyCode As Keys
    Private ReadOnly m_modifiers As HotKeyModifiers
    Friend m_atomId As IntPtr = IntPtr.Zero

    Public Sub New(ByVal name As String, ByVal keyCode As Keys)
        Me.New(name, keyCode, 0)
    End Sub

    Public Sub New(ByVal name As String, ByVal keyCode As Keys, ByVal modifiers As HotKeyModifiers)
        m_name = name
        m_keyCode = keyCode
        m_modifiers = modifiers
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property KeyCode() As Keys
        Get
            Return m_keyCode
        End Get
    End Property

    Public ReadOnly Property Modifiers() As HotKeyModifiers
        Get
            Return m_modifiers
        End Get
    End Property

    Public ReadOnly Property AtomId() As IntPtr
        Get
            Return m_atomId
        End Get
    End Property
End Class

''' <summary>
''' I tasti di scelta rapida registrati per una finestra: Add registra il tasto sotto un atomo
''' globale del suo nome, Clear li libera tutti.
''' </summary>
Public Class HotKeyCollection
    Implements IEnumerable

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Private ReadOnly m_owner As Form
    Private ReadOnly m_keys As New List(Of HotKey)

    Public Sub New(ByVal owner As Form)
        m_owner = owner
    End Sub

    Public Sub Add(ByVal hk As HotKey)
        hk.m_atomId = HotKeyManager.GlobalAddAtom(hk.Name & "_" & AppDomain.CurrentDomain.FriendlyName)
        If HotKeyManager.RegisterHotKey(m_owner.Handle, hk.AtomId.ToInt32, hk.Modifiers, hk.KeyCode) = 0 Then
            log.Error("Tasto di scelta rapida non registrato: " & hk.Name)
        End If
        m_keys.Add(hk)
    End Sub

    Public Sub Clear()
        For Each hk As HotKey In m_keys
            HotKeyManager.UnregisterHotKey(m_owner.Handle, hk.AtomId.ToInt32)
            HotKeyManager.GlobalDeleteAtom(hk.AtomId)
        Next
        m_keys.Clear()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_keys.GetEnumerator()
    End Function
End Class

Public Class HotKeyPressedEventArgs
    Inherits EventArgs

    Private ReadOnly m_hotKey As HotKey

    Public Sub New(ByVal hk As HotKey)
        m_hotKey = hk
    End Sub

    Public ReadOnly Property HotKey() As HotKey
        Get
            Return m_hotKey
        End Get
    End Property
End Class
