' Deletes every file directly inside a directory, leaving subdirectories in place, and reports 0
' on success or -1 on failure.
Imports System.IO


Namespace IO
Public Class Directory

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Shared Function DeleteAllFileInDir(ByVal pathDir As String) As Integer
        ' '''''''''''''''''''''''''''''''''''''''''
        ' Questa funzione cancella tutti i file 
        ' contenuti in una certa directory
        ' Restituisce 0 (successo)  -1 (fallimento)
        ' '''''''''''''''''''''''''''''''''''''''''

        Dim dirInfo As DirectoryInfo
        Dim arrFile As FileInfo()
        Dim file As FileInfo
        Try
            If System.IO.Directory.Exists(pathDir) Then

                dirInfo = New DirectoryInfo(pathDir)

                ' GetFiles lists only the top level; if one deletion throws, files already deleted
                ' stay gone and the result is -1.
                arrFile = dirInfo.GetFiles()

                For Each file In arrFile
                    file.Delete()
                Next

                Return 0
            Else
                ' A missing directory gives -1 just as an exception does, so callers cannot tell
                ' the two cases apart.
                Return -1
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            Return -1
        End Try

    End Function

End Class
End Namespace
