Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Xunit
Imports Belleno.Security

Public Class WindowsLogonTests

    ' The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text).
    Private Shared Function MessageText(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    ' The record the token-info stand-in keeps for the PIN, Nothing when there is none.
    Private Shared Function TokenRecord(ByVal pin As String) As String
        Dim size As Integer = 20000
        Dim ptr As IntPtr = Belleno.BellenoUtility.WindowsLogin.ReadTokenInfo(pin.ToCharArray(), size)
        Return If(ptr = IntPtr.Zero, Nothing, Marshal.PtrToStringAnsi(ptr))
    End Function

    ''' <summary>
    ''' Opens the tray's user management (the PIN answered), runs act on the window, then OK; the
    ''' texts of the message boxes shown, and of an exception in act, go to messages.
    ''' </summary>
    Private Shared Sub Manage(ByVal agent As CBelleno, ByVal answer As DialogAnswerer, ByVal messages As List(Of String), ByVal act As Action(Of frmGinaManager))
        Dim started As Boolean = False
        answer.CustomFor = GetType(frmGinaManager)
        answer.Custom = Function(f As Form)
                            If f.GetType().Name = "MessageBoxForm" Then messages.Add(MessageText(f))
                            If Not TypeOf f Is frmGinaManager OrElse started Then Return False
                            started = True
                            Dim g As frmGinaManager = CType(f, frmGinaManager)
                            f.BeginInvoke(New Action(Sub()
                                                         Try
                                                             act(g)
                                                         Catch ex As Exception
                                                             messages.Add(ex.Message)
                                                         End Try
                                                         g.btnOk.PerformClick()
                                                     End Sub))
                            Return True
                        End Function
        MenuItem(agent, "m_mnuWLManagement").PerformClick()
    End Sub

    <Fact>
    Public Sub ManagementAddsChangesAndDeletesTheTokenUser()
        Dim token As String = Path.Combine(NewFolder(), "token")
        File.WriteAllText(token, "")
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "2468"
            Dim agent As CBelleno = NewAgent(NewFolder())
            Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", token)
            Try
                Dim messages As New List(Of String)
                Dim records As New List(Of String)
                Dim listed As New List(Of String)
                answer.Pin = "2468"
                Manage(agent, answer, messages,
                    Sub(g)
                        ' A field left empty, then the user added.
                        g.txtUser.Text = "mario" : g.txtPwd.Text = "pw1" : g.txtConfirm.Text = "pw1"
                        g.btnSave.PerformClick()
                        g.txtDomain.Text = "ufficio"
                        g.btnSave.PerformClick()
                        records.Add(TokenRecord("2468"))
                        ' A second user: the token holds one.
                        g.btnNew.PerformClick()
                        g.txtUser.Text = "luigi" : g.txtPwd.Text = "x" : g.txtConfirm.Text = "x" : g.txtDomain.Text = "casa"
                        g.btnSave.PerformClick()
                        ' The listed user's password changed.
                        g.lvUsers.Items(0).Selected = True
                        listed.Add(g.txtUser.Text & "@" & g.txtDomain.Text)
                        g.txtPwd.Text = "pw2" : g.txtConfirm.Text = "pw2"
                        g.btnSave.PerformClick()
                        records.Add(TokenRecord("2468"))
                    End Sub)

                ' Reopened: the user is listed again from the token, then deleted.
                Manage(agent, answer, messages,
                    Sub(g)
                        listed.Add(g.lvUsers.Items(0).Text & "@" & g.lvUsers.Items(0).SubItems(1).Text)
                        g.lvUsers.Items(0).Selected = True
                        g.btnDel.PerformClick()
                        listed.Add(g.lvUsers.Items.Count.ToString())
                    End Sub)

                Assert.Equal(New String() {main.frm_Gina_Manager_msg_complete_fields, main.frm_Gina_Manager_msg_user_save_ok, _
                                           main.frm_Gina_Manager_msg_no_more_users, main.frm_Gina_Manager_msg_user_save_ok, _
                                           main.frm_Gina_Manager_msg_user_del_ok}, messages.ToArray())
                Assert.Equal(New String() {"mario,pw1,UFFICIO", "mario,pw2,UFFICIO"}, records.ToArray())
                Assert.Equal(New String() {"mario@UFFICIO", "mario@UFFICIO", "0"}, listed.ToArray())
                Assert.Null(TokenRecord("2468"))
                Assert.False(CGina.SomeUsers())
            Finally
                Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", Nothing)
                StopAgent(agent)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The Mobile edition (no token plugged): the user saved is kept in the program's folder, listed
    ''' again after Refresh and after a new start. A password longer than a record holds is not
    ''' written, and the save says so, for a new user and for a changed password.
    ''' </summary>
    <Fact>
    Public Sub MobileEditionKeepsTheUserWithoutAToken()
        Environment.SetEnvironmentVariable("BELLENO_EPASS_TOKEN", Nothing)
        Using server As New StandInServer(), answer As New DialogAnswerer()
            answer.NewPin = "1357"
            answer.Pin = "1357"
            Dim messages As New List(Of String)
            Dim listed As New List(Of String)
            Dim tooLong As New String("x"c, 20000)
            Dim agent As CBelleno = NewAgent(NewFolder())
            Try
                Assert.Equal(Certificato.VERSIONE_BELLENO.MOBILE, main.mnkCertificato.VersioneBelleno)
                Manage(agent, answer, messages,
                    Sub(g)
                        g.txtUser.Text = "lucia" : g.txtPwd.Text = tooLong : g.txtConfirm.Text = tooLong : g.txtDomain.Text = "ufficio"
                        g.btnSave.PerformClick()
                        g.txtPwd.Text = "pw" : g.txtConfirm.Text = "pw"
                        g.btnSave.PerformClick()
                        g.btnRefresh.PerformClick()
                        listed.Add(g.lvUsers.Items(0).Text & "@" & g.lvUsers.Items(0).SubItems(1).Text)
                        g.lvUsers.Items(0).Selected = True
                        g.txtPwd.Text = tooLong : g.txtConfirm.Text = tooLong
                        g.btnSave.PerformClick()
                    End Sub)
            Finally
                StopAgent(agent)
            End Try
            agent = NewAgent(NewFolder())
            Try
                Manage(agent, answer, messages,
                    Sub(g)
                        listed.Add(g.lvUsers.Items(0).Text & "@" & g.lvUsers.Items(0).SubItems(1).Text)
                        g.lvUsers.Items(0).Selected = True
                        g.btnDel.PerformClick()
                    End Sub)
            Finally
                StopAgent(agent)
            End Try
            Assert.Equal(New String() {main.frm_Gina_Manager_No_Insert, main.frm_Gina_Manager_msg_user_save_ok, _
                                       main.frm_Gina_Manager_msg_user_save_error, main.frm_Gina_Manager_msg_user_del_ok}, messages.ToArray())
            Assert.Equal(New String() {"lucia@UFFICIO", "lucia@UFFICIO"}, listed.ToArray())
            Assert.Null(TokenRecord("1357"))
        End Using
    End Sub

    ''' <summary>
    ''' Without administrator rights the account of an administrator is asked; here (Mono) no
    ''' account can be impersonated, so nothing is installed and the result is
    ''' GINA_FILE_ERROR_FILE_NOT_PRIVELEDGES.
    ''' </summary>
    <Fact>
    Public Sub EnablingWithoutAdministratorRightsAsksAnAccountAndReportsNoPrivileges()
        CLocalizzazione.LoadLanguage("english", False)
        Using answer As New DialogAnswerer()
            Dim messages As New List(Of String)
            Dim tries As Integer = 0
            answer.CustomFor = GetType(frmChangeUser)
            answer.Custom = Function(f As Form)
                                If f.GetType().Name = "MessageBoxForm" Then messages.Add(MessageText(f))
                                If Not TypeOf f Is frmChangeUser OrElse tries > 0 Then Return False
                                tries += 1
                                Dim c As frmChangeUser = CType(f, frmChangeUser)
                                f.BeginInvoke(New Action(
                                    Sub()
                                        c.txtUser.Text = "admin" : c.txtPwd.Text = "segreta"
                                        c.btnOk.PerformClick()
                                        c.txtDomain.Text = "ufficio"
                                        c.btnOk.PerformClick()
                                    End Sub))
                                Return True
                            End Function
            Dim result As Integer = WindowsLogin.EnableDisableWinLogin(CBelleno.STATO_WINDOWS_LOGIN.NON_ATTIVA)
            Assert.Equal(CConst.GINA_FILE_ERROR_FILE_NOT_PRIVELEDGES, result)
            Assert.Equal(New String() {main.frm_Change_User_msg_complete_fields, main.frm_Change_User_invalid_user}, messages.ToArray())
            Assert.Equal("admin", main.newUserLoginName)
            Assert.Equal("ufficio", main.newUserLoginDomain)
        End Using
    End Sub

End Class
