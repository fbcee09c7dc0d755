Imports System.Reflection
Imports log4net
Imports log4net.Config
Imports Belleno.IO
Imports System.Text

Namespace Cryptography
Public Class Utility
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

#Region "Encrypt/Decrypt Stringhe e File"
    ''' <summary>
    ''' Funzione che cifra una stringa e la trasforma in Base64String o anche NON trasformabile
    ''' in quanto potrebbero verificarsi errori con il sistema di codifica applicato.
    ''' </summary>
    ''' <param name="str">Stringa da cifrare</param>
    ''' <param name="cryptoKey">Chiave di cifratura</param>
    ''' <returns>
    ''' '0' se tutto è andato bene
    ''' '-1' in caso di errore
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function EncryptString(ByRef str As String, ByVal cryptoKey As String) As Integer
        Try
            Dim bytes As Byte() = Encoding.Unicode.GetBytes(str)

            If Aes.Encrypt(bytes, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                ' Convert now to Base64.
                str = Convert.ToBase64String(bytes)
                Return Common.VB_NO_ERROR
            Else
                EncryptString = Common.VB_ERROR_RETURN
                str = ""
            End If
        Catch ex As System.Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

    ''' <summary>
    ''' Funzione che decifra unastringa
    ''' </summary>
    ''' <param name="str">Stringa da decifrare</param>
    ''' <param name="cryptoKey">Chiave di decifratura</param>
    ''' <returns>
    ''' '0' se tutto è andato bene
    ''' '-1' in caso di errore
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function DecryptString(ByRef str As String, ByVal cryptoKey As String) As Integer
        Try
            Dim bytes As Byte() = Convert.FromBase64String(str)

            If Aes.Decrypt(bytes, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                str = Encoding.Unicode.GetString(bytes)
                Return Common.VB_NO_ERROR
            Else
                DecryptString = Common.VB_ERROR_RETURN
                str = ""
            End If
        Catch ex As System.Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

    ''' <summary>
    ''' Funzione che cifra il contenuto di un File in memoria e poi lo sovrascrive
    ''' </summary>
    ''' <param name="pathFile">Full File Path</param>
    ''' <param name="cryptoKey">Chiave di cifratura</param>
    ''' <returns>
    ''' '0' se tutto è andato bene
    ''' '-1' in caso di errore
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function EncryptFile(ByVal pathFile As String, ByVal cryptoKey As String) As Integer
        Try
            Dim byteBuffer As Byte() = File.FileToByte(pathFile)
            If Aes.Encrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                If File.ByteToFile(byteBuffer, pathFile).Equals(Common.VB_NO_ERROR) Then
                Else
                    Return Common.VB_ERROR_RETURN
                End If
            Else
                Return Common.VB_ERROR_RETURN
            End If

        Catch ex As System.Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

    ''' <summary>
    ''' Funzione che cifra un file. 
    ''' </summary>
    ''' <param name="plainFile">Path del file da cifrare</param>
    ''' <param name="cipherFile">Path del file cifrato che verrà creato.</param>
    ''' <param name="cryptoKey">Chiave di cifratura</param>
    ''' <returns>
    ''' '0' se tutto è andato bene
    ''' '-1' in caso di errore
    ''' '-2' se il file è già esistente ed è ReadOnly ed occorre chiamare il richiedente di cancellarlo
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function EncryptFile(ByVal plainFile As String, ByVal cipherFile As String, ByVal cryptoKey As String) As Integer
        Try
            Dim byteBuffer As Byte() = File.FileToByte(plainFile)
            If Aes.Encrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                If File.ByteToFile(byteBuffer, cipherFile).Equals(Common.VB_NO_ERROR) Then
                Else
                    Return Common.VB_ERROR_RETURN
                End If
            Else
                Return Common.VB_ERROR_RETURN
            End If

        Catch ioEx As System.IO.IOException
            log.Error("#4# Catturata eccezione: " & ioEx.Message & (vbCr & vbLf & "Sorgente eccezione: " & ioEx.StackTrace))
            Return -2
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

    ''' <summary>
    ''' Funzione che decifra un file.
    ''' </summary>
    ''' <param name="pathFile">Full File Path</param>
    ''' <param name="cryptoKey">Chiave di cifratura</param>
    ''' <returns>
    ''' '0' se tutto è andato bene
    ''' '-1' in caso di errore
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function DecryptFile(ByVal pathFile As String, ByVal cryptoKey As String) As Integer
        Try
            Dim byteBuffer As Byte() = File.FileToByte(pathFile)
            If Aes.Decrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                If File.ByteToFile(byteBuffer, pathFile).Equals(Common.VB_NO_ERROR) Then
                Else
                    Return Common.VB_ERROR_RETURN
                End If
            Else
                Return Common.VB_ERROR_RETURN
            End If

        Catch ex As System.Exception
            log.Error("#6# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function


    ''' <summary>
    ''' Funzione che decifra un file.
    ''' </summary>
    ''' <param name="plainFile">Path del file decifrato che verrà creato.</param>
    ''' <param name="cipherFile">Path del file da decifrare</param>
    ''' <param name="cryptoKey">Chiave di decifratura</param>
    ''' <returns>
    ''' '0' se tutto è andato bene
    ''' '-1' in caso di errore
    ''' '-2' se il file è già esistente ed è ReadOnly ed occorre chiamare il richiedente di cancellarlo
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function DecryptFile(ByVal plainFile As String, ByVal cipherFile As String, ByVal cryptoKey As String) As Integer
        Try
            Dim byteBuffer As Byte() = File.FileToByte(cipherFile)
            If Aes.Decrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                If File.ByteToFile(byteBuffer, plainFile).Equals(Common.VB_NO_ERROR) Then
                Else
                    Return Common.VB_ERROR_RETURN
                End If
            Else
                Return Common.VB_ERROR_RETURN
            End If

        Catch ioEx As System.IO.IOException
            log.Error("#7# Catturata eccezione: " & ioEx.Message & (vbCr & vbLf & "Sorgente eccezione: " & ioEx.StackTrace))
            Return -2
        Catch ex As Exception
            log.Error("#8# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

#End Region

#Region "Conversioni Varie"
    'Deprecato
    Public Shared Function EncStringInFile(ByVal str As String, ByVal pathFile As String, _
                                                       ByVal cryptoKey As String) As Integer
        Try
            'Abbiamo una str che vorremo cifrata e metterla in un file
            Dim res As Integer
            res = EncryptString(str, cryptoKey)
            If res = Common.VB_NO_ERROR Then
                'Proseguiamo
                res = File.StringToFile(str, pathFile)
            End If
            Return res

        Catch ex As System.Exception
            log.Error("#9# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

    'Deprecato
    Public Shared Function DecFileInString(ByRef str As String, ByVal pathFile As String, _
                                                       ByVal cryptoKey As String) As Integer
        Try
            'Abbiamo un file contenente stringhe che vorremo decifrate e postarlo in una string
            Dim res As Integer
            res = File.FileToString(str, pathFile)
            If res = Common.VB_NO_ERROR Then
                'Proseguiamo
                res = DecryptString(str, cryptoKey)
            End If
            Return res

        Catch ex As System.Exception
            log.Error("#10# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

#End Region

#Region "Encrypt/Decrypt Byte e Strings"
    ''' <summary>
    ''' Funzione che permette di cifrare un buffer Byte e poi lo salva in un file.
    ''' </summary>
    ''' <param name="byteBuffer">Stringa da cifrare e salvare.</param>
    ''' <param name="pathFile">Path completo del file da creare.</param>
    ''' <param name="cryptoKey">Chiave di Cifratura</param>
    ''' <returns>
    ''' VB_ERROR_RETURN = -1,
    ''' VB_SUCCESS_RETURN = 0
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function EncByteInFile(ByVal byteBuffer() As Byte, ByVal pathFile As String, _
                                         ByVal cryptoKey As String) As Integer
        Try
            'Abbiamo un file contenente un buffer che vorremo cifrarlo e inserirlo in un buffer diverso
            If Aes.Encrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                If File.ByteToFile(byteBuffer, pathFile).Equals(Common.VB_NO_ERROR) Then
                    Return Common.VB_NO_ERROR
                Else
                    Return Common.VB_ERROR_RETURN
                End If
            Else
                Return Common.VB_ERROR_RETURN
            End If

        Catch ex As System.Exception
            log.Error("#11# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

    ''' <summary>
    ''' Funzione che permette di decifrare un file e lo mette in un buffer.
    ''' </summary>
    ''' <param name="byteBuffer">Buffer da decifrare.</param>
    ''' <param name="pathFile">Path completo del file da decifrare.</param>
    ''' <param name="cryptoKey">Chiave di Cifratura</param>
    ''' <returns>
    ''' VB_ERROR_RETURN = -1,
    ''' VB_SUCCESS_RETURN = 0
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function DecFileInByte(ByRef byteBuffer() As Byte, ByVal pathFile As String, _
                                         ByVal cryptoKey As String) As Integer
        Try
            'Abbiamo un file contenente un buffer cifrato che vorremo decifrare e mnetterlo in un buffer
            byteBuffer = File.FileToByte(pathFile)
            If byteBuffer IsNot Nothing Then
                If Aes.Decrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                    Return Common.VB_NO_ERROR
                Else
                    Return Common.VB_ERROR_RETURN
                End If
            Else
                Return Common.VB_ERROR_RETURN
            End If

        Catch ex As System.Exception
            log.Error("#12# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function

    ''' <summary>
    ''' Funzione che permette di cifrare una stringa e la mette in un buffer byte.
    ''' </summary>
    ''' <param name="str">Stringa da cifrare.</param>
    ''' <param name="byteBuffer">Buffer da cifrare.</param>
    ''' <param name="cryptoKey">Chiave di Cifratura</param>
    ''' <returns>
    ''' VB_ERROR_RETURN = -1,
    ''' VB_SUCCESS_RETURN = 0
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function EncStrToByte(ByVal str As String, ByRef byteBuffer() As Byte, ByVal cryptoKey As String) As Integer
        Try
            byteBuffer = Encoding.Unicode.GetBytes(str)
            If Aes.Encrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                Return Common.VB_NO_ERROR
            Else
                Return Common.VB_ERROR_RETURN
            End If
        Catch ex As System.Exception
            log.Error("#13# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function
    ''' <summary>
    ''' Funzione che permette di decifrare un buffer e lo mette in una stringa.
    ''' </summary>
    ''' <param name="str">Stringa decifrata.</param>
    ''' <param name="byteBuffer">Buffer da decifrare.</param>
    ''' <param name="cryptoKey">Chiave di Cifratura</param>
    ''' <returns>
    ''' VB_ERROR_RETURN = -1,
    ''' VB_SUCCESS_RETURN = 0
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function DecByteToString(ByRef str As String, ByVal byteBuffer() As Byte, ByVal cryptoKey As String) As Integer
        Try
            If byteBuffer IsNot Nothing AndAlso Aes.Decrypt(byteBuffer, cryptoKey).Equals(Common.VB_NO_ERROR) Then
                str = Encoding.Unicode.GetString(byteBuffer)
                Return Common.VB_NO_ERROR
            Else
                DecByteToString = Common.VB_ERROR_RETURN
                str = ""
            End If
        Catch ex As System.Exception
            log.Error("#14# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return Common.VB_ERROR_RETURN
        End Try
    End Function
#End Region

End Class

End Namespace
