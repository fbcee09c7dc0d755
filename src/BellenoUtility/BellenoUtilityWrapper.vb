' Declares entry points into several native libraries, grouped by purpose into small Friend
' classes: a global update message, a heartbeat reset, token info storage, AES encryption and
' certificate import. Most members are direct Declare bindings with no managed logic. WindowsLogin
' is the exception: at call time it picks one of two native libraries by checking
' Sistema.Utility.VersioneWindows. The Crypto members share a native context pointer, which
' callers allocate, give a key, use and then free.
Namespace BellenoUtility
    Friend Class Message
        ' setta un messaggio globale di aggiornamento
        Declare Function SetBellenoMessage Lib "BellenoUtil.dll" (ByVal msgId As Integer) As Integer
        ' legge il messaggio di aggiornamento
        Declare Function GetBellenoMessage Lib "BellenoUtil.dll" () As Integer
    End Class

    Friend Class HeartBeat
        Declare Function HeartBeatReset Lib "BellenoUtil.dll" () As Integer
    End Class

    Friend Class WindowsLogin
        ''' <summary>
        ''' Both private bindings use Alias for the same exported name, so each needs its own
        ''' managed name. tokenInfoSize is ByRef so the native call can write a size back to the
        ''' caller along with the returned pointer.
        ''' </summary>
        Private Declare Function ReadTokenInfo_XP Lib "sGina.dll" Alias "ReadTokenInfo" (ByVal pin() As Char, ByRef tokenInfoSize As Integer) As IntPtr
        Private Declare Function ReadTokenInfo_Vista Lib "BellenoCredentialProvider.dll" Alias "ReadTokenInfo" (ByVal pin() As Char, ByRef tokenInfoSize As Integer) As IntPtr

        Shared Function ReadTokenInfo(ByVal pin() As Char, ByRef tokenInfoSize As Integer) As IntPtr
            ' This is an exact string match: any other value, including a different version
            ' string, takes the sGina.dll path.
            If Sistema.Utility.VersioneWindows = "Vista" Then
                Return ReadTokenInfo_Vista(pin, tokenInfoSize)
            Else
                Return ReadTokenInfo_XP(pin, tokenInfoSize)
            End If
        End Function


        Private Declare Function WriteTokenInfo_XP Lib "sGina.dll" Alias "WriteTokenInfo" (ByVal pin() As Char, ByVal tokenInfo() As Char, ByVal TokenInfoSize As Integer) As Integer
        Private Declare Function WriteTokenInfo_Vista Lib "BellenoCredentialProvider.dll" Alias "WriteTokenInfo" (ByVal pin() As Char, ByVal tokenInfo() As Char, ByVal TokenInfoSize As Integer) As Integer


        ''' <summary>
        ''' Uses the same branch as ReadTokenInfo, so reads and writes on a given system go to the
        ''' same library. The native integer result is returned unchanged.
        ''' </summary>
        Shared Function WriteTokenInfo(ByVal pin() As Char, ByVal tokenInfo() As Char, ByVal TokenInfoSize As Integer) As Integer
            If Sistema.Utility.VersioneWindows = "Vista" Then
                Return WriteTokenInfo_Vista(pin, tokenInfo, TokenInfoSize)
            Else
                Return WriteTokenInfo_XP(pin, tokenInfo, TokenInfoSize)
            End If
        End Function

    End Class


    ''' <summary>
    ''' The context from alloc_aes_context is an opaque native pointer that nothing here releases
    ''' automatically, so every allocation must be paired with free_aes_context.
    ''' </summary>
    Friend Class Crypto
        ' allocate an aes_encryption context
        Declare Function alloc_aes_context Lib "BellenoUtil.dll" () As IntPtr
        ' setup encyption with per-file aes key
        Declare Function aes_set_key Lib "BellenoUtil.dll" (ByVal context As IntPtr, ByVal key() As Byte, ByVal nBits As Integer) As IntPtr
        ' uso con un'aera di memoria in un'unica remsa
        Declare Function aes_encrypt Lib "BellenoUtil.dll" (ByVal context As IntPtr, ByVal input() As Byte, ByVal output As IntPtr, ByVal size As Integer) As Integer
        ''' <summary>
        ''' Takes the same arguments as aes_encrypt: a managed input array and an unmanaged output
        ''' pointer. The caller must therefore supply native memory for the result and keep the
        ''' context alive until the call returns.
        ''' </summary>
        Declare Function aes_decrypt Lib "BellenoUtil.dll" (ByVal context As IntPtr, ByVal input() As Byte, ByVal output As IntPtr, ByVal size As Integer) As Integer
        ' libera l'aes context
        Declare Function free_aes_context Lib "BellenoUtil.dll" (ByVal context As IntPtr) As IntPtr

    End Class

    Friend Class ImportCertificate
        Declare Function ImportPerCertBlob Lib "BellenoUtil.dll" (ByVal arrByte() As Byte, ByVal lung As Integer, ByVal password() As Char) As Integer
        ''' <summary>
        ''' Same shape as ImportPerCertBlob, except that it adds a PIN and passes the password as a
        ''' String rather than a Char array.
        ''' </summary>
        Declare Function ImportCertFromMem Lib "BellenoUtil.dll" (ByVal certStream() As Byte, ByVal certLenght As Integer, ByVal password As [String], ByVal UserPIN As [String]) As Integer
        ''' <summary>
        ''' Binds ImportCertFromMem from a different DLL under a new name, so both same-named
        ''' exports can sit in one class.
        ''' </summary>
        Declare Function ImportCertFromMemory Lib "ImportCertsDll.dll" Alias "ImportCertFromMem" (ByVal certStream() As Byte, ByVal certLenght As Integer, ByVal password As [String], ByVal UserPIN As [String]) As Integer
    End Class


End Namespace
