' Moves files between directories and converts between files and byte arrays or strings. Each
' method catches its own exceptions, logs them under a numbered tag, and signals failure through
' its return value instead of throwing: -1, or Nothing from FileToByte when the file cannot be
' opened. The Finally blocks close the stream again after the normal Close, so the stream is
' released on both the success and the failure path.
Imports Microsoft.VisualBasic
Imports System.IO

Namespace IO
Public Class File

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)


    Public Shared Function MoveFiles(ByVal sourcePath As String, ByVal destPath As String) As Integer

        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' La funzione sposta tutti i file da una direcotry ad un'altra.
        ' Se ci sono anche sottodirectory non le tocca.
        ' Se i file sono già presenti nella directory di destinazione
        ' viene sovrascritto.
        ' In caso di successon restituisce 0 altrimenti -1
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Try
            ' Both directories must exist. The destination name is built by plain concatenation,
            ' so destPath must end with a separator: "C:\out\" plus "a.txt" gives "C:\out\a.txt".
            If System.IO.Directory.Exists(sourcePath) AndAlso System.IO.Directory.Exists(destPath) Then

                Dim dirInfo As DirectoryInfo = New DirectoryInfo(sourcePath)
                Dim arrFile As FileInfo() = dirInfo.GetFiles()

                Dim x As Integer = 0
                    While x < arrFile.Length
                        ' File.Move fails when the target exists, so a file of the same name is
                        ' deleted first, which gives the overwrite; a failure partway leaves the
                        ' earlier files already moved.
                        If System.IO.File.Exists(destPath & arrFile(x).Name) Then System.IO.File.Delete(destPath & arrFile(x).Name)
                        System.IO.File.Move(arrFile(x).FullName, destPath & arrFile(x).Name)
                        x = x + 1
                    End While

                    Return 0
            Else
                Return -1
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            Return -1
        End Try

    End Function


    Public Shared Function FileToByte(ByVal path As String) As Byte()

        Dim byteArray As Byte()

        Dim fileStream As FileStream

        Try
            fileStream = New FileStream(path, FileMode.Open, FileAccess.Read)
            ' The array is sized to the stream length, so a 10-byte file gives indices 0 to 9,
            ' which are filled by a single Read call.
            ReDim byteArray(fileStream.Length - 1)
            fileStream.Read(byteArray, 0, fileStream.Length)
            fileStream.Close()
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        Finally
            If Not fileStream Is Nothing Then fileStream.Close()
        End Try

        Return byteArray

    End Function

    ''' <summary>
    ''' On success the function ends without a Return, so it yields 0, the Integer default; -1
    ''' signals failure. FileMode.Create replaces an existing file.
    ''' </summary>
    Public Shared Function ByteToFile(ByVal byteBuffer() As Byte, ByVal path As String) As Integer
        Dim fileStream As FileStream

        Try
            fileStream = New FileStream(path, FileMode.Create)
            fileStream.Write(byteBuffer, 0, byteBuffer.Length)
            fileStream.Close()
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            Return -1
        Finally
            If Not fileStream Is Nothing Then fileStream.Close()
        End Try

    End Function

    Public Shared Function StringToFile(ByVal str As String, ByVal path As String) As Integer
        Dim w As StreamWriter

        Try
            ' Passing False for append truncates an existing file and rewrites it.
            w = New StreamWriter(path, False)
            w.Write(str)
            w.Close()
            Return 0
        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            Return -1
        Finally
            If Not w Is Nothing Then w.Close()
        End Try

    End Function

    Public Shared Function FileToString(ByRef str As String, ByVal path As String) As Integer
        Dim r As StreamReader

        Try
            ' A missing file returns -1 and leaves str unchanged; otherwise str receives the whole
            ' text.
            If System.IO.File.Exists(path) Then
                r = New StreamReader(path)
                str = r.ReadToEnd
                r.Close()
                Return 0
            Else
                Return -1
            End If
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            Return -1
        Finally
            If Not r Is Nothing Then r.Close()
        End Try

    End Function

End Class
End Namespace
