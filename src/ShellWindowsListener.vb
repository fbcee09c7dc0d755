''' <summary>
''' Segue le finestre di Internet Explorer per lo Smart Panel (main.ShellWindowsHandler, creato
''' all'avvio quando configMnk.WantTB). Qui: abilitare, disabilitare e nascondere il pannello.
''' </summary>
Partial Public Class ShellWindowsListener
    Public Shared ToolBarController As frmController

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
End Class
