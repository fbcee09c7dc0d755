''' <summary>
''' Segue le finestre di Internet Explorer per lo Smart Panel (main.ShellWindowsHandler, creato
''' all'avvio quando configMnk.WantTB): crea il pannello (ToolBarController) e dà a ogni finestra
''' di IE aperta, ora o dopo (WindowRegistered), un BrowserListener; lo lascia quando la finestra
''' si chiude (WindowRevoked). Qui anche abilitare, disabilitare e nascondere il pannello.
''' </summary>
Partial Public Class ShellWindowsListener
    Public Shared ToolBarController As frmController

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private WithEvents m_shellWindows As SHDocVw.ShellWindowsClass
    ' Un listener per finestra seguita
    Private ReadOnly m_listeners As New Dictionary(Of Object, BrowserListener)
    ' Cartella delle macro dell'utente, dove BrowserListener cerca "<dominio>.xml.mmnk"
    Private ReadOnly m_macroDir As String

    Public Sub New()
        Try
            m_macroDir = main.macroFilePath & main.mnkCertificato("") & "\"
            ToolBarController = New frmController()
            ToolBarController.xPos = main.configMnk.Xpos
            ToolBarController.yPos = main.configMnk.Ypos
            TBUtility.ToolbarEnable = True

            m_shellWindows = New SHDocVw.ShellWindowsClass()
            SeguiFinestre()
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Public Sub EnableToolbar()
        TBUtility.ToolbarEnable = True
    End Sub

    Public Sub DisableToolbar()
        TBUtility.ToolbarEnable = False
        HideToolbar()
    End Sub

    Public Sub HideToolbar()
        If Not ToolBarController Is Nothing AndAlso ToolBarController.Visible Then ToolBarController.Hide()
    End Sub

    Private Sub m_shellWindows_WindowRegistered(ByVal lCookie As Integer) Handles m_shellWindows.WindowRegistered
        SeguiFinestre()
    End Sub

    ''' <summary>Lascia le finestre che non sono più fra quelle aperte.</summary>
    Private Sub m_shellWindows_WindowRevoked(ByVal lCookie As Integer) Handles m_shellWindows.WindowRevoked
        Try
            Dim aperte As New List(Of Object)
            For Each w As Object In m_shellWindows
                aperte.Add(w)
            Next
            SyncLock m_listeners
                For Each w As Object In New List(Of Object)(m_listeners.Keys)
                    If Not aperte.Contains(w) Then m_listeners.Remove(w)
                Next
            End SyncLock
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Dà un BrowserListener a ogni finestra di Internet Explorer non ancora seguita (le altre
    ''' finestre della shell, come quelle di Esplora risorse, sono saltate).
    ''' </summary>
    Private Sub SeguiFinestre()
        Try
            For Each w As Object In m_shellWindows
                If Not TypeOf w Is SHDocVw.InternetExplorer Then Continue For
                SyncLock m_listeners
                    If m_listeners.ContainsKey(w) Then Continue For
                    Dim ie As SHDocVw.InternetExplorer = CType(w, SHDocVw.InternetExplorer)
                    Dim bl As New BrowserListener(ie, m_macroDir, ToolBarController)
                    bl.HWND = ie.HWND
                    Try
                        bl.TabHandle = BrowserListener.getFocusedTab(New IntPtr(ie.HWND))
                    Catch ex As Exception
                        ' Senza le finestre di IE (FindWindowEx) la scheda è la finestra stessa,
                        ' come per una finestra senza schede.
                        log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
                        bl.TabHandle = New IntPtr(ie.HWND)
                    End Try
                    m_listeners.Add(w, bl)
                End SyncLock
            Next
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub
End Class
