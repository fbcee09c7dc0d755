Imports System.Text

''' <summary>
''' TripleDES con la chiave key: la chiave è l'MD5 di key, il vettore iniziale zero; il testo è
''' un carattere per byte.
''' </summary>
Public Class TripleDES2
    Public key As String

    Public Function Encrypt(ByVal plainText As String) As Byte()
        Dim dati As Byte() = Encoding.GetEncoding(28591).GetBytes(plainText)
        Return Algoritmo().CreateEncryptor().TransformFinalBlock(dati, 0, dati.Length)
    End Function

    Public Function Decrypt(ByVal cipherText As Byte()) As String
        Return Encoding.GetEncoding(28591).GetString(Algoritmo().CreateDecryptor().TransformFinalBlock(cipherText, 0, cipherText.Length))
    End Function

    Private Function Algoritmo() As System.Security.Cryptography.TripleDES
        Dim alg As System.Security.Cryptography.TripleDES = System.Security.Cryptography.TripleDES.Create()
        alg.Key = System.Security.Cryptography.MD5.Create().ComputeHash(Encoding.Unicode.GetBytes(key))
        alg.IV = New Byte(7) {}
        Return alg
    End Function
End Class

''' <summary>
''' Il TripleDES del certificato di prova (CTrial), con la sua chiave.
''' </summary>
Public Class TripleDES
    Inherits TripleDES2

    Public Sub New()
        key = "<TRIAL_CERT_KEY>"
    End Sub
End Class
