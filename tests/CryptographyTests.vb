Imports System.IO
Imports Xunit
Imports Belleno.Cryptography

Public Class CryptographyTests

    Private Const KEY As String = "0123456789abcdef0123456789abcdef"

    <Fact>
    Public Sub StringRoundTripsThroughAes()
        Dim text As String = "Password: àèìòù 12345"
        Dim cipher As String = text
        Assert.Equal(0, Utility.EncryptString(cipher, KEY))
        Assert.NotEqual(text, cipher)
        Assert.Equal(0, Utility.DecryptString(cipher, KEY))
        Assert.Equal(text, cipher)
    End Sub

    <Fact>
    Public Sub FileRoundTripsToTheOriginalBytes()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim original(1000) As Byte
        Call New Random(7).NextBytes(original)
        File.WriteAllBytes(Path.Combine(dir, "plain.bin"), original)

        Assert.Equal(0, Utility.EncryptFile(Path.Combine(dir, "plain.bin"), Path.Combine(dir, "plain.bin.mnk"), KEY))
        Assert.NotEqual(original, File.ReadAllBytes(Path.Combine(dir, "plain.bin.mnk")))
        Assert.Equal(0, Utility.DecryptFile(Path.Combine(dir, "back.bin"), Path.Combine(dir, "plain.bin.mnk"), KEY))
        Assert.Equal(original, File.ReadAllBytes(Path.Combine(dir, "back.bin")))
    End Sub

    <Fact>
    Public Sub WrongKeyDoesNotDecrypt()
        Dim cipher As String = "segreto"
        Assert.Equal(0, Utility.EncryptString(cipher, KEY))
        Assert.Equal(-1, Utility.DecryptString(cipher, "another key entirely"))
        Assert.Equal("", cipher)
    End Sub

    ''' <summary>
    ''' The recorded program's MD5, timed with HiResTimer over the kernel32 stand-in: two hex digits
    ''' a byte (this file's hash has bytes below 16).
    ''' </summary>
    <Fact>
    Public Sub Md5OfAFileIsItsHashInHex()
        Dim fileName As String = Path.GetTempFileName()
        Dim content(5000) As Byte
        Call New Random(3).NextBytes(content)
        File.WriteAllBytes(fileName, content)
        Dim expected As String = String.Concat(System.Security.Cryptography.MD5.Create().ComputeHash(content).Select(Function(b) String.Format("{0:X2}", b)))
        Assert.Equal(expected, MD5.CalcoloMD5(fileName))
    End Sub

End Class
