' Runs the license activation dialog. On Load it localizes the labels, installs a certificate
' validation callback and creates the ws_ProvisioningBelleno.Attivazione client that every later
' web service call goes through. Clicking btnAttiva runs a fixed chain: license check, reference
' email check, key generation, server-side save, then emailing the key. The chain stops at the
' first step that fails. The helper functions turn web service result codes or exceptions into
' values the click handler branches on. Only a completed activation sets ChiudiForm, and the
' Closing handler reads it to decide whether to ask before a trial copy closes.
Imports Belleno.Security
Imports Microsoft.Web.Services2
Imports Microsoft.Web.Services2.Security.Tokens
Imports log4net
Public Class frmRegister

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Members take values 0 to 6 in declaration order, so DRIVE_REMOVABLE is 2, the value
    ''' VerificaCodiceLicenza compares GetDriveType's result against.
    ''' </summary>
    Public Enum DriveType As Integer
        DRIVE_UNKNOWN 'The drive type cannot be determined.
        DRIVE_NO_ROOT_DIR 'The root directory does not exist.
        DRIVE_REMOVABLE 'The disk can be removed from the drive.
        DRIVE_FIXED 'The disk cannot be removed from the drive.
        DRIVE_REMOTE 'The drive is a remote (network) drive.
        DRIVE_CDROM 'The drive is a CD-ROM drive.
        DRIVE_RAMDISK 'The drive is a RAM disk.
    End Enum

    ''' <summary>
    ''' Created in frmRegister_Load and used by every verification, save and send method, so all of
    ''' them depend on Load having reached that assignment.
    ''' </summary>
    Dim ws As ws_ProvisioningBelleno.Attivazione
    ''' <summary>
    ''' Calls the ANSI variant of the Win32 function, which expects a root path such as "C:\" and
    ''' returns a number matching the DriveType members.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal lpRootPathName As String) As Integer
    ''' <summary>
    ''' Logger named after the declaring type, shared by all methods for error reporting.
    ''' </summary>
    Private ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Set to True only after a complete activation, just before Close, so frmRegister_Closing can
    ''' tell a finished activation from an interrupted one.
    ''' </summary>
    Dim ChiudiForm As Boolean

    Private Sub frmRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' If any step throws, the failure is only logged; ws may stay Nothing, and the next call
        ' through it then fails inside the callers' own Try blocks.
        Try
            Me.Icon = icoForm

            Localize()
            ' ServicePointManager is static, so this replaces the validation callback for every
            ' later HTTPS request in the process, not just this form's.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CPolicy20.ValidateCertificate

            ws = New ws_ProvisioningBelleno.Attivazione
        Catch ex As Exception
            Me.log.Error("#1# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)

        End Try
    End Sub
    Public Sub Localize()
        ' Titles and messages carry a "[Belleno]" placeholder that is swapped for strProductName
        ' at display time.
        Me.Text = frm_Register_title.Replace("[Belleno]", strProductName)
        Me.btnAttiva.Text = str_AttivaOra
        Me.btnCancel.Text = str_Cancella
        Me.lblCL.Text = frm_Register_CL
        Me.lblEmailRif.Text = frm_Register_emailrif
        Me.lblCognome.Text = frm_ProfiloPersonale_Cognome
        Me.lblNome.Text = frm_ProfiloPersonale_Nome
        Me.lblIntro.Text = frm_Register_intro

    End Sub

#Region " registration "
    Public CL As String = ""
    Public Email As String = ""

    ''' <summary>
    ''' Each check shows its own message on failure, so this handler only needs to branch on return
    ''' values and stop.
    ''' </summary>
    Private Sub btnAttiva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttiva.Click
        Dim OldIDCLI As Integer = 0
        Dim cambioCL As String = ""
        If txtCognome.Text.Trim <> "" And txtNome.Text.Trim <> "" Then
            ' OldIDCLI is filled only when the user agrees to reuse an already-activated code;
            ' otherwise it stays 0.
            Dim retVerlic As Integer = VerificaCodiceLicenza(txtCodiceLicenza.Text, OldIDCLI)
            ' A result of 0 continues; -2 means a message was already shown and nothing more
            ' happens; -1 shows the generic problem message.
            If retVerlic.Equals(0) Then
                If VerificaEmailRiferimento(txtCodiceLicenza.Text, txtEmailRif.Text, cambioCL) Then
                    Try
                        Dim pak As String = ws.GeneraProductActivationKey(8)
                        ' SaveDataToChache returns an Integer, so any nonzero result counts as
                        ' success here and 0, including the caught-exception case, as failure.
                        If SaveDataToChache(txtCodiceLicenza.Text, txtEmailRif.Text, pak, txtNome.Text, txtCognome.Text, OldIDCLI, cambioCL) Then
                            ' The partner id sent with the key email depends only on
                            ' strProductName.
                            Select Case strProductName
                                Case "Belleno"
                                    idPartner = 5243
                                Case Else
                                    idPartner = 5755
                            End Select
                            If SendPAK(txtEmailRif.Text, pak, txtCodiceLicenza.Text, txtNome.Text, txtCognome.Text, idPartner, CLocalizzazione.RecuperaCodiceLingua(configMnk.CurrentLanguage)) Then
                                ' Stores email, key and names joined with "|" in an encrypted
                                ' local file, keyed from the certificate and the current PIN.
                                Cryptography.Utility.EncStringInFile(txtEmailRif.Text & "|" & pak & "|" & txtNome.Text & "|" & txtCognome.Text, "pka.mnk", mnkCertificato.EncryptedKey(myCPin.PIN))
                                ' Hiding first keeps this form out of sight while the modal
                                ' frmProductKey runs. ChiudiForm is set before Close so the
                                ' Closing handler does not prompt.
                                Me.Hide()
                                Dim ProdKey As New frmProductKey(txtCodiceLicenza.Text, txtEmailRif.Text)
                                ProdKey.ShowDialog()
                                ChiudiForm = True
                                Me.Close()
                            Else
                                log.Error("btnAttiva_Click : errore nell'invio della mail")
                                MessageBox.Show(frm_Register_emailNotSend, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Else
                            log.Error("btnAttiva_Click : errore nel salvataggio dei dati")
                            MessageBox.Show(frm_Register_savedataError, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Catch ex As Exception
                        log.Error("btnAttiva_Click :" & ex.ToString)
                    End Try
                End If
            ElseIf retVerlic.Equals(-1) Then
                MsgBox(frm_CryptFile_Problem)
            End If
        Else
            MessageBox.Show(frm_Register_NomeCognomeError, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 when registration may proceed and -2 when a message has already been shown. It
    ''' returns -1 on an exception and on the product-id branch below when the drive is not
    ''' removable.
    ''' </summary>
    Function VerificaCodiceLicenza(ByVal CodiceLicenza As String, ByRef OldIDCLI As Integer) As Integer
        Dim risultato As New ws_ProvisioningBelleno.VericaCodiceResult
        VerificaCodiceLicenza = -1
        Try
            risultato = ws.VerificaCodice(CodiceLicenza)
            Select Case risultato.result
                Case 0

                    ' For this one product id, a startup drive that reports removable is refused
                    ' with -2; any other drive type returns -1.
                    If risultato.sfProductId = "01t200000002vUTAAY" Then
                        ' The first three characters of the startup path give the drive root, e.g.
                        ' "C:\Program Files\App" gives "C:\".
                        Dim drivers As String = Application.StartupPath.Substring(0, 3)
                        If GetDriveType(drivers) = 2 Then
                            MessageBox.Show(frm_Register_CodeNotCompatibile.Replace("[Belleno]", strProductName), frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            VerificaCodiceLicenza = -2
                            Exit Function
                        Else
                            VerificaCodiceLicenza = -1
                            Exit Function
                        End If
                    End If
                    VerificaCodiceLicenza = 0
                    Exit Function
                Case -2
                    MessageBox.Show(frm_Register_CodeNotFound, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    VerificaCodiceLicenza = -2
                    Exit Function
                Case -3
                    ' An already-used code may be reused while numAttivazioni is below 3. For
                    ' example, 2 leads to the Yes/No prompt and 3 is refused.
                    If risultato.numAttivazioni < 3 Then
                        If MessageBox.Show(frm_Register_CLusato, frm_Register_CLusato_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                            ' Looks up the client id previously tied to this code so the save step
                            ' can pass it along.
                            OldIDCLI = RecuperaVeccchioCli(CodiceLicenza)
                            VerificaCodiceLicenza = 0
                            Exit Function
                        Else
                            VerificaCodiceLicenza = -2
                            Exit Function
                        End If

                    Else
                        Me.log.Error("VerificaCodiceLicenza : limite di attivazioni raggiunto " & CodiceLicenza)
                        MessageBox.Show(frm_Register_nomoreActivation, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        VerificaCodiceLicenza = -2
                        Exit Function
                    End If

                Case -4
                    Me.log.Error("VerificaCodiceLicenza : code " & risultato.result & " " & risultato.resultDescription)
                    Dim codeExpired As New frmCodeExipred
                    codeExpired.ShowDialog()
                    VerificaCodiceLicenza = -2
                    Exit Function
                Case Else
                    Me.log.Error("VerificaCodiceLicenza : code " & risultato.result & " " & risultato.resultDescription)
                    MessageBox.Show(risultato.resultDescription, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    VerificaCodiceLicenza = -2
                    Exit Function
            End Select
        Catch ex As Exception
            VerificaCodiceLicenza = -1
            Me.log.Error("VerificaCodiceLicenza : " & ex.ToString)
        End Try
    End Function


    ''' <summary>
    ''' Returns True for an unused email or a confirmed reuse. When reusing, it reports through
    ''' cambioCL the other license codes already linked to that email.
    ''' </summary>
    Function VerificaEmailRiferimento(ByVal CodiceLicenza As String, ByVal Email As String, ByRef cambioCL As String) As Boolean
        Dim risultato As ws_ProvisioningBelleno.VericaEmailResult
        ' Nothing converts to False, so a declined prompt and any unhandled result code also
        ' return False.
        VerificaEmailRiferimento = Nothing
        Try
            risultato = ws.VerificaEmailRif(Email)
            Select Case risultato.result
                Case 0
                    Return True
                Case -1
                    Dim resp As DialogResult = MessageBox.Show(frm_register_EmailUsed, frm_register_EmailUsed_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If resp = Windows.Forms.DialogResult.Yes Then
                        VerificaEmailRiferimento = True
                        If risultato.CodiceAssociato <> "" Then
                            cambioCL = risultato.CodiceAssociato
                            ' Removes the code being activated from the comma list. For example,
                            ' "A,B" with code "A" leaves cambioCL as ",B".
                            Dim codiceAssTmp() As String = risultato.CodiceAssociato.Split(","c)
                            For i As Integer = 0 To codiceAssTmp.Length - 1
                                If codiceAssTmp(i) = CodiceLicenza Then
                                    cambioCL = cambioCL.Replace(CodiceLicenza, "")
                                End If
                            Next
                        End If
                        Exit Function
                    End If

                Case -2
                    VerificaEmailRiferimento = False
                    Me.log.Error("VerificaEmailRiferimento : email non valida" & Email)
                    MessageBox.Show(frm_Register_mailNotValid, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Function
            End Select
        Catch ex As Exception
            VerificaEmailRiferimento = False
            Me.log.Error("VerificaEmailRiferimento : " & ex.ToString)
        End Try
    End Function
    Public Function RecuperaVeccchioCli(ByVal codicelicenza As String) As Integer
        ' Not wrapped in Try, so a failing call propagates into VerificaCodiceLicenza's catch,
        ' which returns -1.
        Dim findIDCLI As Integer = ws.findIDCLIbyCL(codicelicenza)

        ' Zero or negative ids from the service are all reported as 0, meaning no previous client.
        If findIDCLI > 0 Then
            Return findIDCLI
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' oldIDcli is declared as String, so the Integer passed by the click handler is converted on
    ''' the way in.
    ''' </summary>
    Public Function SaveDataToChache(ByVal codLic As String, ByVal email As String, ByVal PAK As String, ByVal NOme As String, ByVal cognome As String, ByVal oldIDcli As String, ByVal cambioCL As String) As Integer
        Try
            Return ws.SaveChache(codLic, email, PAK, NOme, cognome, oldIDcli, cambioCL)
        Catch ex As Exception
            Me.log.Error("SaveDataToChache : " & ex.ToString)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Exceptions are logged and reported as False, so the caller shows its send-failure message.
    ''' </summary>
    Function SendPAK(ByVal email As String, ByVal PAK As String, ByVal codlic As String, ByVal Nome As String, ByVal cognome As String, ByVal idpartner As Integer, ByVal lingua As String) As Boolean
        Try
            Return ws.SendEmailPAK(email, PAK, codlic, Nome, cognome, idpartner, lingua, strProductName)
        Catch ex As Exception
            Me.log.Error("SendPAK : " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes without setting ChiudiForm, so a trial copy still gets the interruption prompt.
    ''' </summary>
    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' For a trial version that has not finished activation, it asks for confirmation. Answering No
    ''' cancels the close and keeps the dialog open.
    ''' </summary>
    Private Sub frmRegister_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If ChiudiForm = False And mnkCertificato.VersioneBelleno = Security.Certificato.VERSIONE_BELLENO.TRIAL Then
            Dim result As DialogResult
            result = MessageBox.Show(frm_Register_AttivazioneInterrotta.Replace("[Belleno]", strProductName), strProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If result = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class
