''' <summary>
''' Le voci del menu Aiuto: i file della cartella Manuals si aprono con il programma associato
''' (Process.Start), i programmi e le finestre dell'aiuto si aprono da qui. Gli errori risalgono
''' ai gestori del menu, che li registrano.
''' </summary>
Partial Public Class Help

    ''' <summary>
    ''' La guida rapida nella lingua in uso. avvio dice se la chiamata viene dall'avvio; la guida
    ''' si apre allo stesso modo.
    ''' </summary>
    Public Shared Sub ShowGuida(ByVal avvio As Boolean)
        Process.Start(RecuperaNomeFileAiuto(TIPO_AIUTO.GUIDA_RAPIDA))
    End Sub

    Public Shared Sub ShowNews()
        Process.Start(RecuperaNomeFileAiuto(TIPO_AIUTO.NOVITA))
    End Sub

    ''' <summary>
    ''' La presentazione, il programma Intro\_intro.exe la cui presenza decide la voce del menu.
    ''' </summary>
    Public Shared Sub ShowIntro()
        Process.Start(Application.StartupPath & "\Intro\_intro.exe")
    End Sub

    ''' <summary>
    ''' Il manuale PDF nella lingua in uso (Manuals\Manuale_it.pdf). Senza un lettore PDF
    ''' Process.Start lancia la Win32Exception 1155 (nessuna applicazione associata), che il
    ''' gestore del menu mostra come frm_Agent_msg_error_No_Acrobat.
    ''' </summary>
    Public Shared Sub ShowManual()
        Dim codice As String = CLocalizzazione.RecuperaCodiceLingua(configMnk.CurrentLanguage)
        Process.Start(Application.StartupPath & "\Manuals\Manuale_" & codice & ".pdf")
    End Sub

    ''' <summary>
    ''' La finestra del supporto (assistenza, periferiche, certificati, log), modale come le
    ''' altre finestre del menu.
    ''' </summary>
    Public Shared Sub ShowSupport()
        Using frm As New frmHelp()
            frm.ShowDialog()
        End Using
    End Sub

    Public Shared Sub ShowInfo()
        Using frm As New frmAbout()
            frm.ShowDialog()
        End Using
    End Sub

End Class
