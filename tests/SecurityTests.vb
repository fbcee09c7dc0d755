Imports System.IO
Imports Xunit
Imports Belleno.Cryptography
Imports Belleno.Security

Public Class SecurityTests

    ' A certificate of another CA ("CN=Altra CA"), with an e-mail in its alternative name.
    Private Const FOREIGN_CERT As String = _
        "MIICWjCCAcOgAwIBAgIUYiBF5XpPen2foMcyGgPZh1VncNEwDQYJKoZIhvcNAQELBQAwMDELMAkGA1UEBhMCSVQxDjAMBgNVBAoM" &
        "BUFsdHJvMREwDwYDVQQDDAhBbHRyYSBDQTAeFw0yNjEyMTUwMDM1MzNaFw0zNjEyMTIwMDM1MzNaMDAxCzAJBgNVBAYTAklUMQ4w" &
        "DAYDVQQKDAVBbHRybzERMA8GA1UEAwwIQWx0cmEgQ0EwgZ8wDQYJKoZIhvcNAQEBBQADgY0AMIGJAoGBAMfXoOEW5dEWigCwPa6w" &
        "4Bp1dEQb9ODuiY9DyjUTlhIW35Toe4sAZ2XphvRW3UE6SQsJMKkRu5wKnJYiR7oO7T0pdzgFEmkH209K3LBeaEQfLz3yzwPSTUHM" &
        "TDNIlB24d07shKds76uNNfa2cG4hXrMaTRq4aWc6X0sTLzJjUGrZAgMBAAGjcTBvMB0GA1UdDgQWBBSmq3xWULKworXmH2CM2Pwt" &
        "5sVSXjAfBgNVHSMEGDAWgBSmq3xWULKworXmH2CM2Pwt5sVSXjAPBgNVHRMBAf8EBTADAQH/MBwGA1UdEQQVMBOBEW1hcmlvQGV4" &
        "YW1wbGUuY29tMA0GCSqGSIb3DQEBCwUAA4GBAGLh18cYDAJf1+g9ezhXmmwdhYTNBnhOC9NjaU2MPEgV1yPcs6wQ7RRpCG/2kTI6" &
        "4FqTRTRYbmGudwouowyM6tOA6UMzDVft/3U5rr30D/iHYx3oJzF7+2CuWnHK6291zKr8j3oHxmXdRYL/6uS9lEgdlHb2BudfUytb" &
        "qJ5PrHt6"

    <Fact>
    Public Sub CertificateOfAnotherIssuerIsRefused()
        Dim cert As Microsoft.Web.Services2.Security.X509.X509Certificate = _
            Microsoft.Web.Services2.Security.X509.X509Certificate.FromBase64String(FOREIGN_CERT)
        Assert.Equal("mario@example.com", cert.SubjectAlternativeName)
        Dim certificato As New Certificato(cert)
        Assert.False(certificato.Founded)
        Assert.Equal("", certificato(""))
    End Sub

    <Fact>
    Public Sub FileEncryptedWithTheUserKeyDecryptsOnlyWithTheSamePin()
        Dim dir As String = NewFolder()
        Dim original(2000) As Byte
        Call New Random(11).NextBytes(original)
        File.WriteAllBytes(Path.Combine(dir, "a.bin"), original)
        Dim cert As New Certificato()

        Assert.Equal(0, Utility.EncryptFile(Path.Combine(dir, "a.bin"), Path.Combine(dir, "a.bin.mnk"), cert.EncryptedKey("2468")))
        Assert.Equal(0, Utility.DecryptFile(Path.Combine(dir, "b.bin"), Path.Combine(dir, "a.bin.mnk"), cert.EncryptedKey("2468")))
        Assert.Equal(original, File.ReadAllBytes(Path.Combine(dir, "b.bin")))
        Assert.Equal(-1, Utility.DecryptFile(Path.Combine(dir, "c.bin"), Path.Combine(dir, "a.bin.mnk"), cert.EncryptedKey("1357")))
    End Sub

    <Fact>
    Public Sub CommandLineWindowEncryptsTheFileAfterThePin()
        Dim dir As String = NewFolder()
        Dim file As String = Path.Combine(dir, "nota.txt")
        System.IO.File.WriteAllText(file, "testo da cifrare")
        main.configMnk = New CConfig(Path.Combine(dir, "config.dat"))
        CLocalizzazione.LoadLanguage("english", False)
        main.myToken = Nothing
        main.myCPin = New CPin()
        main.mnkCertificato = New Certificato()
        Using answer As New DialogAnswerer()
            answer.Pin = DEFAULT_PIN
            Using frm As New frmCryptFile(file)
                frm.Show()
                frm.btnCrypt.PerformClick()
            End Using
            Assert.Equal("pin", answer.Seen(0))
        End Using
        Assert.False(System.IO.File.Exists(file))
        Dim back As String = Path.Combine(dir, "back.txt")
        Assert.Equal(0, Utility.DecryptFile(back, file & ".mnk", main.mnkCertificato.EncryptedKey(DEFAULT_PIN)))
        Assert.Equal("testo da cifrare", System.IO.File.ReadAllText(back))
    End Sub

    <Fact>
    Public Sub SoftwarePinIsCheckedAgainstTheHashAndRetriesRunOut()
        main.configMnk = New CConfig(Path.Combine(NewFolder(), "config.dat"))
        main.myToken = Nothing
        main.mnkCertificato = Nothing
        Dim pin As New CPin()
        Dim failed As Boolean
        Using answer As New DialogAnswerer()
            Assert.True(pin.CheckVerifyPin(DEFAULT_PIN, failed))
            Assert.False(pin.CheckVerifyPin("0000", failed))
            Assert.False(pin.CheckVerifyPin("0000", failed))
            Assert.False(failed)
            Assert.False(pin.CheckVerifyPin("0000", failed))
            Assert.True(failed)
            Assert.Equal(New String() {"errato 2/3", "errato 1/3"}, answer.Seen.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TokenPinIsCheckedOnTheTokenAndItsCounterGoesDown()
        Dim token As String = Path.Combine(NewFolder(), "token")
        System.IO.File.WriteAllText(token, "pin=4321" & vbLf & "retries=10" & vbLf & "maxretries=10" & vbLf)
        Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", token)
        Try
            main.configMnk = New CConfig(Path.Combine(NewFolder(), "config.dat"))
            main.mnkCertificato = Nothing
            main.myToken = New Belleno.Security.Feitian.TokenEPass1K()
            Dim pin As New CPin()
            Dim failed As Boolean
            Using answer As New DialogAnswerer()
                Assert.False(pin.CheckVerifyPin(DEFAULT_PIN, failed))
                Assert.Equal(9, main.myToken.RetryLeft)
                Assert.True(pin.CheckVerifyPin("4321", failed))
                Assert.Equal(10, main.myToken.RetryLeft)
                Assert.Equal(New String() {"errato 2/9"}, answer.Seen.ToArray())
            End Using
        Finally
            Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", Nothing)
            main.myToken = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The token in use before any certificate is loaded (as at the first start): when its last
    ''' retry is used, the lock-out is reported and the token's initialisation page is opened.
    ''' </summary>
    <Fact>
    Public Sub TokenPinLocksOutWhenTheTokenRetriesRunOutWithNoCertificate()
        Dim token As String = Path.Combine(NewFolder(), "token")
        System.IO.File.WriteAllText(token, "pin=4321" & vbLf & "retries=2" & vbLf & "maxretries=10" & vbLf)
        Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", token)
        Try
            main.configMnk = New CConfig(Path.Combine(NewFolder(), "config.dat"))
            main.mnkCertificato = Nothing
            main.myToken = New Belleno.Security.Feitian.TokenEPass1K()
            main.strInitTokenUrl = "http://localhost/belleno/inittoken"
            Using answer As New DialogAnswerer()
                answer.Pin = "1111"
                Assert.Equal(CPin.PIN_WRONG, New CPin().CheckPinWithoutThread())
            End Using
            Assert.Equal(0, main.myToken.RetryLeft)
            Assert.Equal(main.strInitTokenUrl, SHDocVw.InternetExplorerClass.Addresses.Last())
        Finally
            Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", Nothing)
            main.myToken = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ChangingTheSoftwarePinStoresItsHash()
        main.configMnk = New CConfig(Path.Combine(NewFolder(), "config.dat"))
        main.myToken = Nothing
        main.mnkCertificato = Nothing
        Dim pin As New CPin()
        Using answer As New DialogAnswerer()
            answer.OldPin = DEFAULT_PIN
            answer.NewPin = "9753"
            Assert.Equal(0, pin.ChangePin(""))
        End Using
        Assert.Equal(MD5.HashString("9753", False), main.configMnk.HashedPin)
        Assert.False(main.configMnk.IsPinDefault)
        Assert.Equal("9753", pin.PIN)
    End Sub

    <Fact>
    Public Sub ChangingTheTokenPinChangesItOnTheToken()
        Dim token As String = Path.Combine(NewFolder(), "token")
        System.IO.File.WriteAllText(token, "pin=4321" & vbLf)
        Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", token)
        Try
            main.configMnk = New CConfig(Path.Combine(NewFolder(), "config.dat"))
            main.mnkCertificato = Nothing
            main.myToken = New Belleno.Security.Feitian.TokenEPass1K()
            Dim pin As New CPin()
            Using answer As New DialogAnswerer()
                answer.OldPin = "4321"
                answer.NewPin = "8642"
                Assert.Equal(0, pin.ChangePin(""))
            End Using
            Assert.True(main.myToken.Login("8642"))
            Assert.False(main.myToken.Login("4321"))
        Finally
            Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", Nothing)
            main.myToken = Nothing
        End Try
    End Sub

End Class
