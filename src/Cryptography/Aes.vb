Imports System.Reflection
Imports System.Runtime.InteropServices
Imports log4net
Imports log4net.Config
Imports Belleno.BellenoUtility

Namespace Cryptography
Public Class Aes
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Funzione che effettua la cifratura dei dati tramite l'algoritmo AES-256.
    ''' Tale funzone utilizza una variante dell'algoritmo originale.
    ''' La Variante prevede l'utilizzo della tecnica utilizzata in Cipher-Block-Chaining
    ''' ma semplificata; Il risultato di un blocco di cifratura non viene superimposto sul blocco plain successivo,
    ''' ma viene solo mentenuto in memoria. Viene utilizzato per cifrare il blocco successivo.
    ''' Sono stati utilizzati 16 round nel processo di espansione della chiave privata a 256 bit.
    ''' Alla base Vi Ã¨ un codice C tradotto in VB It. dello stesso codice PHP di phpQ
    ''' (http://cvs.php.net/viewvc.cgi/pear/SKIP/SKIP/X509/phpQ/AES.php)
    ''' I dati passati devono essere binari. Quindi Se si desidera cifrare delle
    ''' stringhe occorre passare un buffer definito come Byte, ad esempio nel formato UTF8 codePage =65001.
    ''' Un buffer vuoto non viene cifrato. La lunghezza dell'input,
    ''' comunque, puÃ² essere diversa da quella della chiave.
    ''' </summary>
    ''' <param name="byteBuffer">Buffer di dati da crittografare. Il tipo di dato Byte, in Vb a 32 bit = Unsigneg Byte.</param>
    ''' <param name="cryptoKey">Password per la crittografia. La lunghezza della chiave deve essere 32 caratteri (byte).</param>
    ''' <returns>
    ''' VB_ERROR_RETURN = -1,
    ''' VB_SUCCESS_RETURN = 0
    ''' </returns>
    ''' <remarks>
    ''' Non controlla la lunghezza della chiave privata (in bit).
    ''' </remarks>
    Public Shared Function Encrypt(ByRef byteBuffer() As Byte, ByVal cryptoKey As String) As Integer
        Dim rk As IntPtr
        Dim byteKey() As Byte
        Dim uCrypt As IntPtr
        Try
            rk = Crypto.alloc_aes_context()
            ReDim byteKey(32)
            'Prepare the Key
            GetCharArray(cryptoKey, byteKey)
            Crypto.aes_set_key(rk, byteKey, 256)
            Dim len As Integer = byteBuffer.Length
            If len > 0 Then
                uCrypt = Marshal.AllocHGlobal((len \ 15 + 1) * 16 + 1)
                Dim i As Integer = Crypto.aes_encrypt(rk, byteBuffer, uCrypt, len)
                ReDim byteBuffer(i - 1)
                Marshal.Copy(uCrypt, byteBuffer, 0, i)
                Marshal.FreeHGlobal(uCrypt)
            End If
            Return VB_SUCCESS_RETURN
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return VB_ERROR_RETURN
        Finally
            'libero la memoria occupata
            If Not rk.Equals(IntPtr.Zero) Then Crypto.free_aes_context(rk)
            rk = Nothing
            byteKey = Nothing
            uCrypt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Funzione che effettua la decifratura dei dati tramite l'algoritmo AES-256.
    ''' Tale funzone utilizza una variante dell'algoritmo originale.
    ''' La Variante prevede l'utilizzo della tecnica utilizzata in Cipher-Block-Chaining
    ''' ma semplificata; Il risultato di un blocco di cifratura non viene superimposto sul blocco plain successivo,
    ''' ma viene solo mentenuto in memoria. Viene utilizzato per cifrare il blocco successivo.
    ''' Sono stati utilizzati 16 round nel processo di espansione della chiave privata a 256 bit.
    ''' Alla base Vi Ã¨ un codice C tradotto in VB It. dello stesso codice PHP di phpQ
    ''' (http://cvs.php.net/viewvc.cgi/pear/SKIP/SKIP/X509/phpQ/AES.php)
    ''' I dati passati devono essere binari. Quindi Se si desidera cifrare delle
    ''' stringhe occorre passare un buffer definito come Byte, ad esempio nel formato UTF8 codePage =65001.
    ''' Un buffer vuoto non viene decifrato. La lunghezza dell'input,
    ''' comunque, puÃ² essere diversa da quella della chiave.
    ''' </summary>
    ''' <param name="byteBuffer">Buffer di dati da decriptare. Il tipo di dato Byte, in Vb a 32 bit = Unsigneg Byte.</param>
    ''' <param name="cryptoKey">Password per la crittografia. La lunghezza della chiave deve essere 32 caratteri (byte).</param>
    ''' <returns>
    ''' VB_ERROR_RETURN = -1,
    ''' VB_SUCCESS_RETURN = 0
    ''' </returns>
    ''' <remarks>
    ''' Non controlla la lunghezza della chiave privata (in bit).
    ''' </remarks>
    Public Shared Function Decrypt(ByRef byteBuffer() As Byte, ByVal cryptoKey As String) As Integer
        Dim rk As IntPtr
        Dim byteKey() As Byte
        Dim uCrypt As IntPtr
        Try
            rk = Crypto.alloc_aes_context()
            ReDim byteKey(32)
            'Prepare the Key
            GetCharArray(cryptoKey, byteKey)
            Crypto.aes_set_key(rk, byteKey, 256)
            Dim len As Integer = byteBuffer.Length
            If len > 0 Then
                uCrypt = Marshal.AllocHGlobal((len \ 15 + 1) * 16 + 1)
                Dim i As Integer = Crypto.aes_decrypt(rk, byteBuffer, uCrypt, len)
                ReDim byteBuffer(i - 1)
                Marshal.Copy(uCrypt, byteBuffer, 0, i)
                Marshal.FreeHGlobal(uCrypt)
            End If
            Return VB_SUCCESS_RETURN
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return VB_ERROR_RETURN
        Finally
            'libero la memoria occupata
            If Not rk.Equals(IntPtr.Zero) Then Crypto.free_aes_context(rk)
            rk = Nothing
            byteKey = Nothing
            uCrypt = Nothing
        End Try
    End Function


    Private Shared Function GetCharArray(ByVal strKey As String, ByRef byteString() As Byte) As Integer
        Try
            Dim i As Integer
            For i = 0 To byteString.Length - 1
                byteString(i) = &H0
            Next

            For i = 0 To strKey.Length - 1
                byteString(i) = CByte(Asc(strKey.Substring(i, 1)))
            Next

        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
            Return VB_ERROR_RETURN
        End Try
    End Function


End Class
End Namespace
