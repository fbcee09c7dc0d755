Imports System.IO
Imports Xunit

Public Class ActivationTests

    Private Shared Sub Configure()
        main.configMnk = New CConfig(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dat"))
        CLocalizzazione.LoadLanguage("english", False)
    End Sub

    <Fact>
    Public Sub ActivationIsRefusedByTheLicenceServer()
        Configure()
        Using server As New StandInServer()
            Dim attivazione As New CAttivazione()
            attivazione.User = "AB123-CD456"
            attivazione.Password = "mario@example.com"
            Assert.Equal(CInt(APP_ERR_CODE.APP_ERR_INIT), attivazione.Attiva())
            Assert.True(server.Received("Rilascia"))

            attivazione.User = ""
            Assert.Equal(-15, attivazione.Attiva())
        End Using
    End Sub

    <Fact>
    Public Sub CredentialRecoveryIsRefused()
        Configure()
        Using server As New StandInServer()
            Dim attivazione As New CAttivazione()
            attivazione.Email = "mario@example.com"
            Assert.Equal(CInt(ws_ProvisioningBelleno.Attivazione.EmailCL.Errore), attivazione.RecuperaCredenziali())
            Assert.True(server.Received("InviaCredenziali"))
        End Using
    End Sub

    <Fact>
    Public Sub RegistrationShowsThatTheCodeDoesNotExist()
        Configure()
        Using server As New StandInServer(), answer As New DialogAnswerer(), frm As New frmRegister()
            frm.Show()
            Assert.Equal(-2, frm.VerificaCodiceLicenza("AB123-CD456", 0))
            Assert.True(server.Received("VerificaCodice"))
            Assert.Equal(main.frm_ProfiloPersonale_Error & ": OK", answer.Seen(0))
        End Using
    End Sub

    <Fact>
    Public Sub ProductKeyShowsThatNoActivationWasFound()
        Configure()
        Using server As New StandInServer(), answer As New DialogAnswerer(), frm As New frmProductKey("AB123-CD456", "mario@example.com")
            frm.Show()
            frm.txtProductKey.Text = "PAK12345"
            frm.btnProcedi.Enabled = True
            frm.btnProcedi.PerformClick()
            Assert.True(server.Received("LoadChacheCLPAK"))
            Assert.Equal(main.frm_ProfiloPersonale_Error & ": OK", answer.Seen(0))
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub ProductKeyRecoveryWithTheServerOutOfReachShowsTheProblem()
        Configure()
        Using server As New StandInServer()
            ' A server that drops the connection unanswered, a second later: by then the waiting
            ' message is up (a thread stopped while its window is being made hangs Mono's X11).
            Dim unanswering As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            unanswering.Start()
            Dim port As Integer = CType(unanswering.LocalEndpoint, Net.IPEndPoint).Port
            Dim drop As New Threading.Thread(Sub()
                                                 Dim client As Net.Sockets.TcpClient = unanswering.AcceptTcpClient()
                                                 Threading.Thread.Sleep(1000)
                                                 client.Close()
                                                 unanswering.Stop()
                                             End Sub)
            drop.IsBackground = True
            drop.Start()
            Global.Belleno.My.MySettings.Default("Belleno_ws_ProvisioningBelleno_Attivazione") = "http://127.0.0.1:" & port & "/"
            ' The messages run on threads of their own; the one with OK enabled is answered (the
            ' waiting message's thread is stopped by the program, so it is left alone).
            Dim shown As String = ""
            Dim answer As New Threading.Thread(Sub()
                                                   Do While shown = ""
                                                       Try
                                                           For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                                               Dim msg As frmCustomMessage = TryCast(f, frmCustomMessage)
                                                               If msg IsNot Nothing AndAlso msg.btnOk.Enabled Then
                                                                   shown = msg.lblDescription.Text
                                                                   msg.Invoke(New Action(AddressOf msg.btnOk.PerformClick))
                                                               End If
                                                           Next
                                                       Catch ex As InvalidOperationException
                                                       End Try
                                                       Threading.Thread.Sleep(100)
                                                   Loop
                                               End Sub)
            answer.IsBackground = True
            answer.Start()
            Using frm As New frmProductKey("AB123-CD456", "mario@example.com")
                frm.Show()
                frm.txtEmail.Text = "mario@example.com"
                frm.btnDownloadCertificato.Enabled = True
                frm.btnDownloadCertificato.PerformClick()
            End Using
            Assert.Equal(main.frm_CryptFile_Problem, shown)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateServerAnswersTheNewestFileOfTheEdition()
        Using server As New StandInServer()
            Dim updater As New wsUpdater.Updater()
            Assert.Equal("", updater.CheckUpdate("Office", "2.1"))
            For Each name As String In {"Office_2.0.zip", "Office_2.3.zip", "Office_2.2.zip", "Mobile_2.9.zip", "Office_Vista_3.0.zip"}
                File.WriteAllText(Path.Combine(server.UpdatesFolder, name), "")
            Next
            Assert.Equal("Office_2.3.zip", updater.CheckUpdate("Office", "2.1"))
            Assert.Equal("", updater.CheckUpdate("Office", "2.3"))
            Assert.Equal("Office_Vista_3.0.zip", updater.CheckUpdate("Office_Vista", "2.1"))
        End Using
    End Sub

End Class
