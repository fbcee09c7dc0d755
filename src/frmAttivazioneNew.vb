''' <summary>
''' Chiede il codice licenza (User) e l'e-mail di riferimento (Password) per l'attivazione; dal
''' collegamento "dimenticato" chiede invece l'e-mail (Email) a cui inviare il codice licenza.
''' Attiva e Invia chiudono con OK.
''' </summary>
Public Class frmAttivazioneNew

    Public ReadOnly Property User() As String
        Get
            Return txtCodiceLicenza.Text
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return txtEmailRif.Text
        End Get
    End Property

    Public ReadOnly Property Email() As String
        Get
            Return txtEmail.Text
        End Get
    End Property

    Private Sub frmAttivazioneNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_Register_title.Replace("[Belleno]", strProductName)
        lblDescription.Text = frm_Attivazione_Description1 & vbCrLf & frm_Attivazione_Description2 & vbCrLf & frm_Attivazione_SubDescription
        lblCL.Text = frm_Register_CL
        lblEmailRif.Text = frm_Register_emailrif
        lblNeedTime.Text = frm_Attivazione_NeedTime1 & vbCrLf & frm_Attivazione_NeedTime2
        lblNotRemember.Text = frm_Attivazione_NotRemember
        lnkClick.Text = frm_Attivazione_Click
        lblEmail.Text = frm_Attivazione_Email
        btnInvia.Text = frm_Attivazione_Send
        btnAttiva.Text = frm_NoCertFound_btnAttiva
        btnAnnulla.Text = str_Cancella
    End Sub

    Private Sub lnkClick_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClick.LinkClicked
        ' Il recupero esclude l'attivazione: i campi dell'attivazione vengono svuotati.
        txtCodiceLicenza.Text = ""
        txtEmailRif.Text = ""
        txtCodiceLicenza.Enabled = False
        txtEmailRif.Enabled = False
        btnAttiva.Enabled = False
        pnlRecuperaCredenziali.Visible = True
        Me.AcceptButton = btnInvia
        txtEmail.Focus()
    End Sub

    Private Sub btnAttiva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttiva.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnInvia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvia.Click
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
