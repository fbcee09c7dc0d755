''' <summary>
''' Chiede il PIN attuale e il nuovo PIN due volte. Con il PIN predefinito (primo avvio) il PIN
''' attuale è già scritto. Il nuovo PIN deve avere almeno MIN_PIN caratteri, coincidere con la
''' conferma e non essere quello predefinito; la barra ne mostra la robustezza.
''' </summary>
Public Class frmChangePin
    Private Const MIN_PIN As Integer = 4

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal defaultPin As String)
        InitializeComponent()
        txtOldPin.Text = defaultPin
        txtOldPin.Enabled = False
    End Sub

    Public ReadOnly Property OldPin() As String
        Get
            Return txtOldPin.Text
        End Get
    End Property

    Public ReadOnly Property NewPin() As String
        Get
            Return txtNewPin.Text
        End Get
    End Property

    Private Sub frmChangePin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_change_PIN_title
        lblInfo.Text = frm_change_PIN_Info
        lblOldPin.Text = frm_change_PIN_lbl_Old_Pin
        lblNewPin.Text = frm_change_PIN_lbl_New_Pin
        lblConfirm.Text = frm_change_PIN_lbl_Pin_Confirm
        lblWarning.Text = frm_change_PIN_lbl_Warning
        btnOk.Text = frm_change_PIN_btn_OK
        btnAnnulla.Text = frm_change_PIN_btn_Annulla
        MostraForza()
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

    Private Sub txtNewPin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNewPin.TextChanged
        MostraForza()
    End Sub

    ''' <summary>
    ''' Vuoto: nessuna barra; sotto gli 8 caratteri o di un solo tipo (solo cifre, solo lettere):
    ''' debole; con lettere e cifre: media, e sicura da 8 caratteri con anche altri simboli.
    ''' </summary>
    Private Sub MostraForza()
        Dim pin As String = txtNewPin.Text
        Dim tipi As Integer = 0
        If pin Like "*[0-9]*" Then tipi += 1
        If pin Like "*[a-zA-Z]*" Then tipi += 1
        If pin Like "*[!0-9a-zA-Z]*" Then tipi += 1
        If pin = "" Then
            picForza.Image = imgBarraNoPin
            lblForza.Text = ""
        ElseIf pin.Length < 8 OrElse tipi < 2 Then
            picForza.Image = imgBarraEasy
            lblForza.Text = frm_Change_Pin_Easy
        ElseIf tipi < 3 Then
            picForza.Image = imgBarraMedium
            lblForza.Text = ""
        Else
            picForza.Image = imgBarraStrong
            lblForza.Text = frm_Change_Pin_Strong
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If txtNewPin.Text.Length < MIN_PIN Then
            MsgBox(frm_change_PIN_msg_pin_too_short, MsgBoxStyle.Exclamation, frm_change_PIN_title)
        ElseIf txtNewPin.Text <> txtConfirm.Text Then
            MsgBox(frm_change_PIN_msg_pin_different, MsgBoxStyle.Exclamation, frm_change_PIN_title)
        ElseIf txtNewPin.Text = DEFAULT_PIN Then
            MsgBox(frm_change_PIN_msg_No_Default_PIN, MsgBoxStyle.Exclamation, frm_change_PIN_title)
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
