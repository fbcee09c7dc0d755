''' <summary>
''' I messaggi a fumetto sull'icona dell'agente nella barra delle applicazioni. Senza icona (avvio
''' da riga di comando) il messaggio va solo nel log.
''' </summary>
Public Module VisualizzazioneMessaggi
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Private Const DURATA_FUMETTO As Integer = 5000

    Public Sub ShowTrayInfo(ByVal title As String, ByVal text As String)
        MostraFumetto(title, text, ToolTipIcon.Info)
    End Sub

    Public Sub ShowTrayError(ByVal title As String, ByVal text As String)
        MostraFumetto(title, text, ToolTipIcon.Error)
    End Sub

    Private Sub MostraFumetto(ByVal title As String, ByVal text As String, ByVal icona As ToolTipIcon)
        log.Info(title & ": " & text)
        If Not main.mnkIcon Is Nothing Then main.mnkIcon.ShowBalloonTip(DURATA_FUMETTO, title, text, icona)
    End Sub
End Module
