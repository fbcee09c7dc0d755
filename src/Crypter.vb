Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Cifra o decifra il file FileIn in FileOut con Rijndael. La chiave è lo SHA-256 della password
''' Key, il vettore iniziale l'MD5 della stringa IV. Un file di ingresso che manca solleva
''' ApplicationException; una chiave sbagliata, in decifratura, CryptographicException.
''' </summary>
Public Class Crypter
    Public Enum CryptAlgorithms
        Rijndael
    End Enum

    Public CryptAlgorithm As CryptAlgorithms = CryptAlgorithms.Rijndael
    Public IV As String
    Public Key As String
    Public FileIn As String
    Public FileOut As String

    Public Sub Encrypt()
        Trasforma(True)
    End Sub

    Public Sub Decrypt()
        Trasforma(False)
    End Sub

    Private Sub Trasforma(ByVal cifra As Boolean)
        If Not System.IO.File.Exists(FileIn) Then Throw New ApplicationException("File non trovato: " & FileIn)
        Dim dati As Byte() = System.IO.File.ReadAllBytes(FileIn)
        Using alg As New RijndaelManaged()
            alg.Key = SHA256.Create().ComputeHash(Encoding.Unicode.GetBytes(Key))
            alg.IV = System.Security.Cryptography.MD5.Create().ComputeHash(Encoding.Unicode.GetBytes(IV))
            Dim t As ICryptoTransform
            If cifra Then t = alg.CreateEncryptor() Else t = alg.CreateDecryptor()
            System.IO.File.WriteAllBytes(FileOut, t.TransformFinalBlock(dati, 0, dati.Length))
        End Using
    End Sub
End Class
