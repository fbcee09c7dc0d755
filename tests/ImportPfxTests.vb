Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates
Imports Xunit
Imports Belleno.Security

Public Class ImportPfxTests

    ' A PKCS#12 made with openssl (-legacy: RC2-40 and 3DES, as Windows exports): the self-signed
    ' "CN=Prova Importazione PFX, O=Prove Belleno, C=IT" (not a licence certificate) with its key.
    ' The password has 16 characters: a Char() of 16 or 32 goes to the library with no NUL after
    ' it unless the caller adds one.
    Private Const PFX As String = _
        "MIIGYQIBAzCCBicGCSqGSIb3DQEHAaCCBhgEggYUMIIGEDCCAw8GCSqGSIb3DQEHBqCCAwAwggL8AgEAMIIC9QYJKoZIhvcNAQcB" &
        "MBwGCiqGSIb3DQEMAQYwDgQInDGPizyHFjMCAggAgIICyL2KN2UMI91cUUsHA3RPQUDqwRHI/trTaKcNM2rHs80zH9aUcMd0b1+j" &
        "a/jFq2F97RGTyzAXoHzn97Dkd0pZyc3Q1tR4CbKTPKnieW4Whm8SdyY1pS37F8tQGtMfgph154qitMV9lbscX6Q9OmCn33SjiDd8" &
        "br+vA2kUu9eTkVbPvBB+FO6LXCYKoD1+edPcKCWSDuR0wh+C4ywbz3c+BaEOufgs+bxF6mMkxmt7pLjsOdx8kks19bZR8vn7xr0K" &
        "EZzdQLkSShYltOLlsouyGbLGhiH2LBiNZ/7+ZFDe3dElkf32XwV6EHDfjokhk8l9dugtMX+tEmNi9jlwenqocW3tN8JDmTcz3Msj" &
        "PDgysZDSXiRmJrN5ppUsj50uZjEkNtmKekdi8cMyTAZHpwDQwcp/0JjEzHrevtsetEAfriLoAnxLJxPhXYa5880wnmMzNRMKThYZ" &
        "gtb3kYmR/onL7HRZ41wWgkiy3aHSZoxWw0s9DvOJhji+1mlEgiaZCa0geMFSuHpSSP4G0Pmd1r3jG3upFJMfTsf99JqatmujigTY" &
        "Kx79rUFYfTDb2/LRw7pBrBrLVn5tfH50nhs4+U5+tpdcgtEwV5zsfrPmbR4HJdCHqEdQgnHYnpMM7mI4sAHNeEhUOfrw2L/7YKyq" &
        "lNDdLXuBlKNnMaBwNx+XEpJKe8k0wHSIfTgv3ITnqeK9KlhwU7yYBHGCRzN0IO+Rf4P3iIr7YTfQQ13pnKLMTLsxglpdujqCOAb4" &
        "vzhbqIqtX661szLM+7teB5dr5pq9B1vawwzz8bX/2I1DZOtG55iUmvAvDQIIZdR3a6ivZu9PTnQybDHa0ewPwqmqKdYe+yBe8yU5" &
        "2R4tE++X0kXgbSGieSKsl0f7VKlIQYQt6/OPtQFwITWeMRzRSHgxbeHiDTHZRx6pt5R4lVDXhd1S+4yuKcFcQPT0Rnrt5wAwggL5" &
        "BgkqhkiG9w0BBwGgggLqBIIC5jCCAuIwggLeBgsqhkiG9w0BDAoBAqCCAqYwggKiMBwGCiqGSIb3DQEMAQMwDgQIqYugUoVZj4IC" &
        "AggABIICgEWHFDlQtAuWyPf8IfdZ/hzRQ5hM4VSJL0RdPNkhBg+cSdvyiHRedKOzJr9rE1PsJrqi733gAF6NA9QRZodCtUk7da6d" &
        "zRKlVyoP+mEdxoHqvgRc4PbYmF9jlqx5b7Hvxu2J4KxLNR8SJ+4BFTtEZhlVyf3PpLLXcpRnP0BYYkuv0sQG1YbvXntvvcI20FVD" &
        "iWPb8TYpu0tsyqe3ISReir0fO22MWa1yvFckXSE/SVA1gP/JGj0FFbUlHhrFHN9KRxJz9EhNXrwdjE9O7xquwbVXRAQMbd2sWlA6" &
        "5TyVkOLUZ9ZcpgnGwTHZ9rXewJ86r/xYlncdWt19C4Krk4cvmMMyAnS9auGL4OQrVE7BN17YRoHq6ZVEdY8WJOI6ubglDnT8Ah8X" &
        "+JVbb2FceRS7lKLW2n33BXX+da+6KK14EFt6UM30iLXRU/LET01G2pP6T6i+Q6ZB/5Tf9p2xCr6skvLHeoV8aJlTMcr4ete1HyVN" &
        "Vo3Y+lugXryxABdhXJ8rm3TBPBQnFl6xuZsV99IThVoKXtSO3bZtHHaFHwQLsxIf2vIbxZIYoyqNPjPsxUh160ybb+qtmC3Ni/He" &
        "8rK+o2tIO4Pm+1mOSOkRl5YNSta1YtFphmGq3hxxUz2N8wSSrppCk8VU91I8HqZlXaNxgFcJqXBp0GStmS0+QLswyTgu6dBTeTTA" &
        "RlCckoFRVbdq7gdqxWoclMNfpLDZOAt/fZmB2LFpKklRqGvtxOhlDTLEEKAGTzfOkHtKTHvqBvuZnHeIXKAWYQM+x/hhLzn8j31J" &
        "nRQW5Rwa+L6kffKWRKHNA9UiECypc4t01zlLGSuIRIYp8keMELymGvpDQ/r0YZMxJTAjBgkqhkiG9w0BCRUxFgQUTC1DXA+W/n8n" &
        "aHK6LyDqRUgVP8IwMTAhMAkGBSsOAwIaBQAEFEftIcaGDJHMAzs7tCvsYPlE4ak8BAgkrBD0EKfJuAICCAA="
    Private Const PFX_PASSWORD As String = "Segreta-Lunga-16"
    Private Const THUMBPRINT As String = "4C2D435C0F96FE7F276872BA2F20EA4548153FC2"

    Private Shared ReadOnly CertsFolder As String = Path.Combine(Application.StartupPath, "certs")

    ''' <summary>
    ''' The PFX in a new folder, as firma.pfx. The certs folder beside the program is set aside
    ''' until Cleanup, which also takes the certificate out of the store.
    ''' </summary>
    Private Shared Function Prepare() As String
        If Directory.Exists(CertsFolder) Then Directory.Move(CertsFolder, CertsFolder & ".test")
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "firma.pfx")
        System.IO.File.WriteAllBytes(file, Convert.FromBase64String(PFX))
        Return file
    End Function

    Private Shared Sub Cleanup(ByVal pfxFile As String)
        Directory.Delete(Path.GetDirectoryName(pfxFile), True)
        RemoveFromStore()
        If Directory.Exists(CertsFolder) Then Directory.Delete(CertsFolder, True)
        If Directory.Exists(CertsFolder & ".test") Then Directory.Move(CertsFolder & ".test", CertsFolder)
    End Sub

    ' Read as the program reads the user's store.
    Private Shared Function InStore() As Boolean
        For Each cert As Microsoft.Web.Services2.Security.X509.X509Certificate In Certificates.GetAllCertificates()
            If cert.Thumbprint = THUMBPRINT Then Return True
        Next
        Return False
    End Function

    Private Shared Sub RemoveFromStore()
        Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadWrite)
        Try
            For Each cert As X509Certificate2 In store.Certificates.Find(X509FindType.FindByThumbprint, THUMBPRINT, False)
                store.Remove(cert)
            Next
        Finally
            store.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ImportFromTheTrayMenuPutsTheCertificateInTheStoreAndKeepsIt()
        Dim pfxFile As String = Prepare()
        Try
            Using server As New StandInServer(), answer As New DialogAnswerer()
                answer.NewPin = "2468"
                answer.Pin = "2468"
                answer.CustomFor = GetType(frmImportPFX)
                answer.Custom = Function(f As Form)
                                    If TypeOf f Is frmImportPFX Then
                                        Dim frm As frmImportPFX = CType(f, frmImportPFX)
                                        ' What the file dialog leaves.
                                        frm.txtFile.Text = pfxFile
                                        frm.btnImport.Enabled = True
                                        answer.CustomFor = GetType(frmInputPwd)
                                        frm.btnImport.PerformClick()
                                        Return True
                                    ElseIf TypeOf f Is frmInputPwd Then
                                        Dim frm As frmInputPwd = CType(f, frmInputPwd)
                                        answer.Seen.Add("password")
                                        frm.txtPassword.Text = PFX_PASSWORD
                                        frm.btnOk.PerformClick()
                                        Return True
                                    End If
                                    Return False
                                End Function
                Dim agent As CBelleno = NewAgent()
                Try
                    Assert.Equal(Certificato.VERSIONE_BELLENO.MOBILE, main.mnkCertificato.VersioneBelleno)
                    AgentHost.MenuItem(agent, "m_mnuImportPFX").PerformClick()
                    Assert.Contains("password", answer.Seen)
                    Assert.True(InStore())
                    Assert.True(File.Exists(Path.Combine(CertsFolder, "firma.ocert")))
                    Assert.True(File.Exists(Path.Combine(CertsFolder, "certs.mdat")))

                    ' The saved copy brings it back (what the Mobile start does), and the store
                    ' entry is the one X509Store itself removes.
                    RemoveFromStore()
                    Assert.False(InStore())
                    CMobile.GetCertificates()
                    Assert.True(InStore())
                Finally
                    StopAgent(agent)
                End Try
            End Using
        Finally
            Cleanup(pfxFile)
        End Try
    End Sub

    <Fact>
    Public Sub WrongPasswordImportsNothing()
        Dim pfxFile As String = Prepare()
        Try
            main.configMnk = New CConfig(Path.Combine(Path.GetDirectoryName(pfxFile), "config.dat"))
            CLocalizzazione.LoadLanguage("english", False)
            main.myToken = Nothing
            main.myCPin = New CPin()
            main.mnkCertificato = New Certificato()
            Assert.Equal(-5, Certificates.ImportaCertificato(pfxFile, "Segreta-Lunga-17", ""))
            Assert.False(InStore())
            Assert.False(File.Exists(Path.Combine(CertsFolder, "firma.ocert")))
            Assert.False(File.Exists(Path.Combine(CertsFolder, "certs.mdat")))
        Finally
            Cleanup(pfxFile)
        End Try
    End Sub

    <Fact>
    Public Sub AfterAPinChangeTheSavedCertificateStillComesBack()
        Dim pfxFile As String = Prepare()
        Try
            Using server As New StandInServer(), answer As New DialogAnswerer()
                answer.NewPin = "2468"
                Dim agent As CBelleno = NewAgent()
                Try
                    Assert.Equal(1, Certificates.ImportaCertificato(pfxFile, PFX_PASSWORD, main.myCPin.PIN))
                    answer.OldPin = "2468"
                    answer.NewPin = "1357"
                    AgentHost.MenuItem(agent, "m_mnuChangePin").PerformClick()
                    Assert.Equal("1357", main.myCPin.PIN)

                    RemoveFromStore()
                    CMobile.GetCertificates()
                    Assert.True(InStore())
                Finally
                    StopAgent(agent)
                End Try
            End Using
        Finally
            Cleanup(pfxFile)
        End Try
    End Sub

    ''' <summary>
    ''' Certificates saved by an older build (a.mmnk with its password in certs.dat, keyed by the
    ''' MD5 of its name and encrypted the old way) become a.ocert and certs.mdat under the current
    ''' key, and the conversion reports success.
    ''' </summary>
    <Fact>
    Public Sub OldCertificatesAreConvertedWithTheirPasswords()
        Dim pfxFile As String = Prepare()
        Try
            main.configMnk = New CConfig(Path.Combine(Path.GetDirectoryName(pfxFile), "config.dat"))
            main.myToken = Nothing
            main.mnkCertificato = Nothing
            main.myCPin = New CPin()
            Using answer As New DialogAnswerer()
                answer.Pin = DEFAULT_PIN
                Assert.Equal(0, main.myCPin.CheckPinWithoutThread())
            End Using
            Dim serial As Object = GetType(CMobile).GetMethod("GetDriveSerialNumber", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {CStr(Application.StartupPath(0))})
            Dim key As String = serial.ToString() & DEFAULT_PIN
            Dim password() As Byte = System.Text.Encoding.Unicode.GetBytes("segreto")
            Assert.Equal(0, Belleno.Cryptography.Aes.Encrypt(password, DEFAULT_PIN))
            Directory.CreateDirectory(CertsFolder)
            Dim tdes As New TripleDES2()
            tdes.key = key
            File.WriteAllBytes(Path.Combine(CertsFolder, "a.mmnk"), tdes.Encrypt("contenuto"))
            File.WriteAllText(Path.Combine(CertsFolder, "certs.dat"), Belleno.Cryptography.MD5.HashString("a.mmnk", False) & vbCrLf & _
                              System.Text.Encoding.Unicode.GetString(password) & vbCrLf, System.Text.Encoding.Unicode)

            Assert.True(CMobile.RiCrittografaVecchiCertificati())
            Dim certificato() As Byte = Nothing
            Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInByte(certificato, Path.Combine(CertsFolder, "a.ocert"), key))
            Assert.Equal(System.Text.Encoding.ASCII.GetBytes("contenuto"), certificato)
            Dim dati As String = ""
            Assert.Equal(0, Belleno.Cryptography.Utility.DecFileInString(dati, Path.Combine(CertsFolder, "certs.mdat"), key))
            Assert.Equal("<Certs><Cert File=""a.ocert"">segreto</Cert></Certs>", dati)
            Assert.False(File.Exists(Path.Combine(CertsFolder, "a.mmnk")))
        Finally
            Cleanup(pfxFile)
        End Try
    End Sub

End Class
