''' <summary>
''' Trial reminder form: the caller sets DayLeft before showing it, then Load fills in the logo and
''' localized texts, and the buttons open the purchase page, start activation or close the form.
''' </summary>
Public Class frmTrial
    Inherits System.Windows.Forms.Form
    Private _dayleft As Integer
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Must be set before the form loads, because Load reads the value to decide whether Continue
    ''' stays enabled.
    ''' </summary>
    Public WriteOnly Property DayLeft() As Integer
        Set(ByVal Value As Integer)
            _dayleft = Value
        End Set
    End Property


    Private Sub frmTrial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm

        PictureBox1.Image = imgLogoTrial
        Me.Localize()
        If _dayleft <= 0 Then
            Me.btnContinua.Enabled = False
        End If
    End Sub
    Public Sub Localize()
        Me.Text = frm_Trial_title.Replace("[Belleno]", strProductName)
        lblBold.Text = frm_Trial_Thanks.Replace("[Belleno]", strProductName)
        ' Clamping keeps the displayed count non-negative. Load calls this before its own check,
        ' so a value of -3 becomes 0 and still disables Continue.
        If (_dayleft < 0) Then
            _dayleft = 0
        End If
        lblBody1.Text = frm_Trial_body1.Replace("[Belleno]", strProductName)
        lblBody2.Text = frm_Trial_body2.Replace("[dayLeft]", CStr(_dayleft))
        btnAcquista.Text = str_Acquista
        btnAttiva.Text = str_AttivaOra
        btnContinua.Text = str_continua
        lnkLicenza.Text = str_ViewLicenza
    End Sub

    Private Sub btnAcquista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcquista.Click
        ' Only Italian opens the purchase page without a language parameter. Any other language
        ' adds the English one.
        If configMnk.CurrentLanguage.ToLower = "italian" Then
            IE.IEUtility.ApriBrowser("http://www.vendor.example/buy/Menu_Buy_1.aspx")
        Else
            IE.IEUtility.ApriBrowser("http://www.vendor.example/buy/Menu_Buy_1.aspx?lng=en")
        End If
    End Sub

    Private Sub btnContinua_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinua.Click
        Me.Close()
    End Sub

    Private Sub btnAttiva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttiva.Click
        'The user may want also have a registration key.
        Dim decryptKey As String = mnkCertificato.EncryptedKey(myCPin.PIN)
        Dim FileTxt As String
        ' The file is decrypted with a key derived from the PIN. A return of 0 leads to the
        ' product key form, and any other result leads to registration. This form stays hidden
        ' during the modal dialog and closes after it returns.
        If Cryptography.Utility.DecFileInString(FileTxt, "pka.mnk", decryptKey) = 0 Then
            Dim frmPK As New frmProductKey
            Me.Hide()
            frmPK.ShowDialog()

        Else

            Dim frmReg As New frmRegister
            Me.Hide()
            frmReg.ShowDialog()
        End If
        Me.Close()

    End Sub

    Private Sub lnkLicenza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkLicenza.Click
        Dim frmLic As New frmLicenza

        frmLic.ShowDialog()
        frmLic.Dispose()

    End Sub


End Class
