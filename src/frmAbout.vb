''' <summary>
''' La finestra delle informazioni (menu Aiuto > Informazioni): logo, prodotto e versione, avviso
''' sul diritto d'autore e i dati del certificato dell'utente.
''' </summary>
Public Class frmAbout

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Icon = main.icoForm
        picLogo.Image = main.imgLogoAbout
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Localize()
    End Sub

    Private Sub Localize()
        Me.Text = main.frm_Agent_mnu_Info
        lblTitle.Text = main.frm_about_lbl_Title.Replace("[Belleno]", main.strProductName) & main.strApplicationVersion
        lblDisclaimer.Text = main.frm_about_lbl_Disclaimer
        lnkCertInfo.Text = main.frm_about_lnk_Cert_Info
        btnOk.Text = main.frm_about_btn_Ok
    End Sub

    ''' <summary>
    ''' Il titolare, l'e-mail, il numero di serie e l'edizione del certificato in uso.
    ''' </summary>
    Private Sub lnkCertInfo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCertInfo.LinkClicked
        Try
            Dim cert As Security.Certificato = main.mnkCertificato
            MsgBox(cert.Subject & vbCrLf & cert.Email & vbCrLf & cert("-") & vbCrLf & cert.VersioneBelleno.ToString, _
                   MsgBoxStyle.Information, main.frm_about_lnk_Cert_Info)
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
