' Lists the serial numbers passed in through Seriali as numbered lines and lets the user go on
' only when there is exactly one. Pressing OK runs a chain on the license code in cl. First
' frmRegister checks the code and the reference email, then the web service generates an
' activation key. The data is then cached, the key is emailed and stored encrypted, and
' frmProductKey opens. Each step runs only if the previous one succeeded, and failures are logged.
Imports log4net

#Region "IMPORT NAMESPACE"

Imports Belleno.Cryptography
Imports Belleno.Cryptography.Utility

#End Region

Public Class frmSeriali
    Inherits System.Windows.Forms.Form
    Private ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Sub frmSeriali_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'assegno l'icona al form eliminando le altre sul solito vb.net
        Me.Icon = main.icoForm

        Localize()

#Region "imposto valori di default"
        Me.txtListaSeriali.Text = ""
        lblDescription.Focus()

        lblSupport.Visible = False
        lnkSupport.Visible = False

        Dim i As Integer
        ' Builds the text as "1. A", then appends CrLf and "2. B", so two serials give two
        ' numbered lines. Load reads m_seriali.Length, so Seriali must be set before the form
        ' loads.
        For i = 0 To m_seriali.Length - 1
            If i = 0 Then
                Me.txtListaSeriali.Text = (i + 1).ToString & ". " & m_seriali(i)
            Else
                With Me.txtListaSeriali
                    .Text = .Text & ControlChars.CrLf & (i + 1).ToString & ". " & m_seriali(i)
                End With
            End If
        Next

#End Region

#Region "attivo o meno il pulsante 'OK'"
        ' OK is offered only for a single serial. With zero or several serials, the user can only
        ' cancel.
        If Me.m_seriali.Length = 1 Then
            Me.btnOk.Visible = True
        Else
            Me.btnOk.Visible = False
        End If
#End Region

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Effettua la localizzazione delle stringhe
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub Localize()
        'localizziamo e carichiamo la stringhe sulla form
        Me.Text = main.frm_about_lbl_Title.Replace("[Belleno]", main.strProductName) & main.strApplicationVersion
        lblDescription.Text = main.frm_Seriali_Description
        lblSupport.Text = main.frm_Seriali_lblSupport
        Me.lnkSupport.Text = main.strDefaultEmailSupport
        Me.bntCancel.Text = main.str_Cancella

        lblSpieg.Text = main.frm_Seriali_Spiegazione

    End Sub

    Private Sub lnkSupport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSupport.LinkClicked
        Try

            Dim pInfo As New ProcessStartInfo()
            ' The mailto URI opens the default mail client addressed to the support address shown
            ' in the link. Any failure is only logged.
            pInfo.FileName = "mailto:" & Me.lnkSupport.Text
            pInfo.CreateNoWindow = True
            pInfo.Arguments = "-r -s"
            Dim prc As Process = Process.Start(pInfo)
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & ControlChars.CrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' This property is write-only: the caller's array is stored as is in m_seriali.
    ''' </summary>
    Public WriteOnly Property Seriali() As String()
        Set(ByVal Value As String())
            m_seriali = Value
        End Set
    End Property

    Private m_seriali() As String
    ''' <summary>
    ''' These public inputs are set by the caller. OK passes them on to the license checks, the
    ''' cache, the email and the encrypted file.
    ''' </summary>
    Public cl As String = ""
    Public email As String = ""
    Public Nome As String = ""
    Public Cognome As String = ""

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim IdLicenza As Integer
        Dim SendPakOK, RegistraInCache, ControllaLicenza As Boolean
        Dim ProductActivationKey As String
        Dim Device_Id As String
        Dim rp As ws_ProvisioningBelleno.Attivazione

        Try
            ' ServicePointManager is process-wide, so this callback governs every later HTTPS call
            ' in the application. Creation errors are only logged.
            Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CPolicy20.ValidateCertificate
            rp = New ws_ProvisioningBelleno.Attivazione
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & ControlChars.CrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

        Dim frmRegister As New frmRegister
        ' This frmRegister instance is used only for its check methods. IdLicenza goes into the
        ' check and later, as text, into the cache save.
        Dim CodLic As Integer = frmRegister.VerificaCodiceLicenza(Me.cl, IdLicenza)


        ' Only Fail_GenericError shows the user a message. Other non-success codes end with no
        ' feedback.
        If (CodLic.Equals(BOAzioniRitorno.Success)) Then
            ControllaLicenza = frmRegister.VerificaEmailRiferimento(Me.cl, Me.email, Device_Id)


            If ControllaLicenza Then
                Try

                    ProductActivationKey = rp.GeneraProductActivationKey(8)
                    RegistraInCache = frmRegister.SaveDataToChache(Me.cl, Me.email, ProductActivationKey, Me.Nome, Me.Cognome, CStr(IdLicenza), Device_Id)

                    If RegistraInCache Then
                        SendPakOK = frmRegister.SendPAK(Me.email, ProductActivationKey, Me.cl, Me.Nome, Me.Cognome, main.idPartner, CLocalizzazione.RecuperaCodiceLingua(main.configMnk.CurrentLanguage))
                        ' On success, cl, the key, Nome and Cognome are concatenated and encrypted
                        ' into pka.mnk with the key that mnkCertificato returns for the current
                        ' PIN.
                        If SendPakOK Then
                            'memorizzo il pak criptato per le sessioni successive
                            Utility.EncStringInFile(Me.cl & ProductActivationKey & Me.Nome & Me.Cognome, "pka.mnk", main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
                            ' The form is hidden rather than closed, so the modal product key
                            ' dialog runs first. Close follows once that dialog returns.
                            Me.Hide()
                            Dim frm As New frmProductKey(Me.cl, Me.email)
                            frm.ShowDialog()
                            Me.Close()
                        Else
                            'errore nell'invio della mail
                            log.Error("btnAttiva_Click : errore nell'invio della mail")

                            MessageBox.Show(main.frm_Register_emailNotSend, main.frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End If
                    Else
                        'errore nel salvataggio dei dati
                        log.Error("btnAttiva_Click : errore nel salvataggio dei dati")
                        MessageBox.Show(main.frm_Register_savedataError, main.frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Catch ex As Exception
                    log.Error("btnAttiva_Click :" & ex.ToString)
                End Try

            End If
        Else
            If CodLic.Equals(BOAzioniRitorno.Fail_GenericError) Then
                MsgBox(main.frm_CryptFile_Problem)

            End If
        End If


    End Sub

    Private Sub bntCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntCancel.Click
        ' Gives a caller using ShowDialog an explicit Cancel result.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

End Class
