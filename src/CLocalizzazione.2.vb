Imports log4net
Imports System.Resources

Partial Public Class CLocalizzazione

#Region "Attributi privati"
    Private Shared m_rm As ResourceManager
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
#End Region

#Region "Metodi private"

    Private Shared Function GetString(ByVal stringa As String) As String
        Try
            Dim r As String = m_rm.GetString(stringa)

            ' A missing key returns Nothing rather than throwing.
            If Not (r Is Nothing) Then
                Return r
            Else
                Return StringaDefault(stringa)
            End If
        Catch ex As Exception
            ' Lookup failures, such as a missing resource set, are logged here instead of reaching
            ' the interface.
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & _
                    "Sorgente eccezione: " & ex.StackTrace)
            Return StringaDefault(stringa)
        End Try
    End Function
#End Region
End Class
