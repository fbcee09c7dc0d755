Option Explicit On 

Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

Namespace Cryptography
Public Class MD5
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Shared Function HashString(ByVal inputPin As String, Optional ByVal fake As Boolean = False) As String
        Dim returnValue As String = ""
        Dim inputBytes() As Byte
        Dim i As Integer

        If fake = False Then
            Try


                ' Create a new instance of the MD5 object.
                Dim md5Hasher As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()

                ' Convert the input string to a byte array and compute the hash.
                inputBytes = md5Hasher.ComputeHash(Encoding.Unicode.GetBytes(inputPin))

                ' Create a new Stringbuilder to collect the bytes
                ' and create a string.
                Dim sb As New StringBuilder()

                ' Loop through each byte of the hashed data 
                ' and format each one as a hexadecimal string.
                For i = 0 To (inputBytes.Length - 1)
                    sb.Append(inputBytes(i).ToString("x2"))
                Next i

                ' Return the hexadecimal string.
                returnValue = sb.ToString.ToUpper

            Catch ex As Exception
                log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
                Return ""
            Finally
            End Try
        Else
            ' fake

            If Len(inputPin) <= 32 Then
                ' add some space to fill
                returnValue = FillSpaces(inputPin, 32 - Len(inputPin))
            Else
                returnValue = Mid(inputPin, 1, 32)
            End If
        End If

        Return returnValue
    End Function

    Public Shared Function CalcoloMD5(ByVal procFileName As String) As String
        Dim myMD5 As String = ""
        Dim fs As FileStream = Nothing
        Try
            Dim mytimer As HiResTimer

            ' definisce il tempo di inizio
            mytimer = New HiResTimer()
            mytimer.StartTimer()

            ' rileva il contenuto del file da processare per creare poi la signature
            fs = New System.IO.FileStream(procFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8192)
            Dim md5gen As New MD5CryptoServiceProvider()
            md5gen.ComputeHash(fs)
            fs.Close()

            mytimer.StopTimer()

            ' definisce la signature calcolata
            Dim hash As Byte() = md5gen.Hash

            Dim sb As New StringBuilder()

            Dim b As Byte
            For Each b In hash
                sb.Append(String.Format("{0:X2}", b))
            Next
            myMD5 = sb.ToString()
        Catch ex As Exception
            log.Error("#1# Catturata eccezione con causa: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        Finally
            If Not fs Is Nothing Then fs.Close()
        End Try
        Return myMD5
    End Function

    Private Shared Function FillSpaces(ByVal inputString As String, ByVal spaceNumber As Integer) As String
        Dim j As Integer
        If spaceNumber > 0 Then
            For j = 1 To spaceNumber Step 1
                inputString = inputString + " "
            Next
        End If
        Return inputString
    End Function
End Class
End Namespace
