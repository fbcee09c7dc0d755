''' <summary>
''' La guida del programma: i file di aiuto nella cartella Manuals, uno per lingua.
''' </summary>
Partial Public Class Help
    Public Enum TIPO_AIUTO
        GUIDA_RAPIDA
        NOVITA
    End Enum

    ''' <summary>
    ''' Il file della guida rapida o delle novità nella lingua in uso, con il codice della lingua
    ''' come i file NewFeats di StartUp (Manuals\GuidaRapida_it.htm, Manuals\Novita_en.htm).
    ''' </summary>
    Public Shared Function RecuperaNomeFileAiuto(ByVal tipo As TIPO_AIUTO) As String
        Dim codice As String = CLocalizzazione.RecuperaCodiceLingua(configMnk.CurrentLanguage)
        If tipo = TIPO_AIUTO.GUIDA_RAPIDA Then
            Return Application.StartupPath & "\Manuals\GuidaRapida_" & codice & ".htm"
        End If
        Return Application.StartupPath & "\Manuals\Novita_" & codice & ".htm"
    End Function
End Class
