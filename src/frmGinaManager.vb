Imports System.Runtime.InteropServices

''' <summary>
''' The Windows users who log on with the token under the current PIN (main.myCPin.PIN). The token
''' keeps one record "user,password,DOMAIN" per PIN (CMobile.AggiungiUtente writes it whole,
''' CMobile.CambiaPassword changes its password), so the list holds at most MAX_UTENTI users.
''' New clears the fields for a new user; selecting the user lets Save change its password; Delete
''' empties the record. Every change is written to the token at once; OK and Cancel only close.
''' </summary>
Public Class frmGinaManager
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Const MAX_UTENTI As Integer = 1
    ' 20000 is the buffer size the token reader is given, as in CMobile.
    Private Const DIM_BUFFER As Integer = 20000

    ' True while the fields describe a user still to be added.
    Private m_nuovo As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmGinaManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_Gina_Manager_Title
        lblMessage.Text = frm_Gina_Manager_lbl_Message
        clnUser.Text = frm_Gina_Manager_cln_User
        clnDomain.Text = frm_Gina_Manager_cln_Domain
        lblUser.Text = frm_Gina_Manager_lbl_User
        lblPwd.Text = frm_Gina_Manager_lbl_Pwd
        lblConfirm.Text = frm_Gina_Manager_lbl_Pwd
        lblDomain.Text = frm_Gina_Manager_lbl_Domain
        btnNew.Text = frm_Gina_Manager_btn_New
        btnSave.Text = frm_Gina_Manager_btn_Save
        btnDel.Text = frm_Gina_Manager_btn_Del
        btnRefresh.Text = frm_Gina_Manager_btn_Refresh
        btnOk.Text = frm_Gina_Manager_btn_Ok
        btnAnnulla.Text = frm_Gina_Manager_btn_Annulla
        CaricaUtenti()
        Nuovo()
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

    ''' <summary>
    ''' Fills the list from the token's record for the current PIN; no record, no user.
    ''' </summary>
    Private Sub CaricaUtenti()
        lvUsers.Items.Clear()
        Try
            Dim size As Integer = DIM_BUFFER
            Dim ptr As IntPtr = BellenoUtility.WindowsLogin.ReadTokenInfo(main.myCPin.PIN.ToCharArray(), size)
            If Not ptr.Equals(IntPtr.Zero) Then
                Dim campi() As String = Marshal.PtrToStringAnsi(ptr).Split(","c)
                If campi.Length >= 3 Then
                    lvUsers.Items.Add(New ListViewItem(New String() {campi(0), campi(2)}))
                End If
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub Nuovo()
        m_nuovo = True
        lvUsers.SelectedItems.Clear()
        txtUser.Text = ""
        txtPwd.Text = ""
        txtConfirm.Text = ""
        txtDomain.Text = ""
        txtUser.ReadOnly = False
        txtDomain.ReadOnly = False
    End Sub

    Private Sub lvUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsers.SelectedIndexChanged
        If lvUsers.SelectedItems.Count = 0 Then Return
        m_nuovo = False
        txtUser.Text = lvUsers.SelectedItems(0).Text
        txtDomain.Text = lvUsers.SelectedItems(0).SubItems(1).Text
        txtPwd.Text = ""
        txtConfirm.Text = ""
        txtUser.ReadOnly = True
        txtDomain.ReadOnly = True
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Nuovo()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        CaricaUtenti()
        Nuovo()
    End Sub

    ''' <summary>
    ''' A new user is added when it is not listed and there is room; a selected user gets the new
    ''' password.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim user As String = txtUser.Text.Trim()
            Dim domain As String = txtDomain.Text.Trim()
            If user = "" OrElse txtPwd.Text = "" OrElse domain = "" Then
                MsgBox(frm_Gina_Manager_msg_complete_fields, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
                Return
            End If
            If txtPwd.Text <> txtConfirm.Text Then
                MsgBox(frm_Gina_Manager_PasswordNonCoincidenti, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
                Return
            End If

            If m_nuovo Then
                For Each item As ListViewItem In lvUsers.Items
                    If item.Text.ToUpper() = user.ToUpper() AndAlso item.SubItems(1).Text = domain.ToUpper() Then
                        MsgBox(frm_Gina_Manager_User_Present, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
                        Return
                    End If
                Next
                If lvUsers.Items.Count >= MAX_UTENTI Then
                    MsgBox(frm_Gina_Manager_msg_no_more_users, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
                ElseIf CMobile.AggiungiUtente(main.myCPin.PIN, user, txtPwd.Text, domain) Then
                    MsgBox(frm_Gina_Manager_msg_user_save_ok, MsgBoxStyle.Information, frm_Gina_Manager_Title)
                    CaricaUtenti()
                    Nuovo()
                Else
                    MsgBox(frm_Gina_Manager_No_Insert, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
                End If
            Else
                If CMobile.CambiaPassword(user, "", domain, txtPwd.Text) Then
                    MsgBox(frm_Gina_Manager_msg_user_save_ok, MsgBoxStyle.Information, frm_Gina_Manager_Title)
                    CaricaUtenti()
                    Nuovo()
                Else
                    MsgBox(frm_Gina_Manager_msg_user_save_error, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
                End If
            End If
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            MsgBox(frm_Gina_Manager_msg_user_save_error, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
        End Try
    End Sub

    ''' <summary>
    ''' The selected user goes by emptying the token's record for the current PIN.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        If lvUsers.SelectedItems.Count = 0 Then
            MsgBox(frm_Gina_Manager_NoDeleteUser, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
            Return
        End If
        Try
            If BellenoUtility.WindowsLogin.WriteTokenInfo(main.myCPin.PIN.ToCharArray(), New Char() {}, 0) = -1 Then
                MsgBox(frm_Gina_Manager_msg_user_del_error, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
            Else
                MsgBox(frm_Gina_Manager_msg_user_del_ok, MsgBoxStyle.Information, frm_Gina_Manager_Title)
            End If
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            MsgBox(frm_Gina_Manager_msg_user_del_error, MsgBoxStyle.Exclamation, frm_Gina_Manager_Title)
        End Try
        CaricaUtenti()
        Nuovo()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
