Option Strict On
Option Explicit On 
Option Compare Binary

Imports System.Windows.Forms

Partial Public Class frmCryptFile

#Region "Membri della classe"
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
#End Region

#Region "Funzioni e subroutine proprie della classe"

    Public Sub New(Optional ByVal strFile As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The designer hides this checkbox. Setting txtFile.Text below raises TextChanged, which
        ' sets its visibility and the button state again from whether the path exists.
        cbDeleteFile.Visible = True

        If strFile <> "" Then
            Dim strExt As String
            ' Mode comes from the last four characters, case-insensitive, so "a.txt.mnk" means
            ' decrypt. A path shorter than four characters throws here.
            strExt = strFile.Substring(strFile.Length - 4, 4)

            If strExt.ToUpper.Equals(".MNK") Then
                btnCrypt.Text = frm_CryptFile_Decrittografa
            Else
                btnCrypt.Text = frm_CryptFile_Crittografa
            End If

            txtFile.Text = strFile

            btnCrypt.Enabled = True
            ' A disabled choose button marks the form as opened for one file. btnCrypt_Click then
            ' disposes the form after a single attempt.
            btnChoiceFile.Enabled = False
        Else
            txtFile.Text = frm_CryptFile_TxtNoFilePlain
            btnCrypt.Text = frm_CryptFile_Crittografa
            btnCrypt.Enabled = False
            btnChoiceFile.Enabled = True
        End If
    End Sub


    Private Sub frmCryptFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This allows you to associate an icon with the form at runtime
        Me.Icon = main.icoForm
        Localize()
        ' The placeholder text stands for "no file chosen", so the tray hint is shown only in that
        ' case.
        If txtFile.Text = frm_CryptFile_TxtNoFilePlain Then
            VisualizzazioneMessaggi.ShowTrayInfo(frm_Agent_mnu_CryptFile, frm_CryptFile_Balloon)
        End If
    End Sub

    Private Sub Localize()
        'Setup the form 
        Me.Text = frm_Agent_mnu_CryptFile
        btnEnd.Text = frm_CryptFile_Fine
        btnChoiceFile.Text = frm_CryptFile_Choice
        cbDeleteFile.Text = frm_CryptFile_DeleteFile
    End Sub

    Private Sub btnChoiceFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChoiceFile.Click
        Dim odialog As OpenFileDialog
        Dim dlgResult As DialogResult

        odialog = New OpenFileDialog
        odialog.Multiselect = False
        odialog.ShowHelp = False
        dlgResult = odialog.ShowDialog()
        If dlgResult = Windows.Forms.DialogResult.OK Then
            ' Setting the text raises TextChanged, which picks the mode and enables the crypt
            ' button.
            txtFile.Text = odialog.FileName
        End If
    End Sub

    Private Sub btnCrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCrypt.Click
        Dim FileSource, FileCrypt, fileResultLocalName As String
        Dim intRes As Integer
        Dim FileProcessed As Boolean = False

        Try
            intRes = main.myCPin.CheckPin(Me.Text)
            ' Any result other than 0 skips the whole operation.
            If intRes = 0 Then
                'esempio completo di chiamata per decriptare e criptare un file
                FileProcessed = False
                FileSource = txtFile.Text
                If FileSource = "" Then
                    'messaggio campo testo vuoto
                    log.Debug("il campo deve essere pieno")
                ElseIf Not System.IO.File.Exists(FileSource) Then
                    log.Debug("Il file non esiste")
                Else
                    Me.Visible = False
                    ' The button caption holds the mode, so the two localized captions must stay
                    ' different.
                    If btnCrypt.Text = frm_CryptFile_Crittografa Then
                        ' "a.txt" becomes "a.txt.mnk" beside the source.
                        FileCrypt = FileSource + ".mnk"
                        Select Case Cryptography.Utility.EncryptFile(FileSource, FileCrypt, mnkCertificato.EncryptedKey(myCPin.PIN))
                            ' Any code other than 0, -1 or -2 shows no message and leaves FileProcessed
                            ' False.
                            Case 0
                                MsgBox(frm_CryptFile_CryptOk)
                                FileProcessed = True
                                'ok
                            Case -1
                                MsgBox(frm_CryptFile_Problem)
                                FileProcessed = False
                                'file vuoto
                            Case -2
                                MsgBox(frm_CryptFile_FileInUse)
                                FileProcessed = False
                                'file utilizzato
                        End Select
                    ElseIf btnCrypt.Text = frm_CryptFile_Decrittografa Then
                        ' The ".mnk" suffix is stripped for the suggested name, e.g. "a.txt.mnk"
                        ' gives "a.txt".
                        fileResultLocalName = FileSource.Substring(0, FileSource.Length - 4)
                        Dim dialog As New SaveFileDialog
                        dialog.FileName = fileResultLocalName
                        dialog.CheckFileExists = False
                        Dim res As DialogResult = dialog.ShowDialog
                        fileResultLocalName = dialog.FileName
                        If fileResultLocalName <> "" And res = Windows.Forms.DialogResult.OK Then
                            ' The destination comes first here, while EncryptFile takes the source
                            ' first.
                            Select Case Cryptography.Utility.DecryptFile(fileResultLocalName, FileSource, mnkCertificato.EncryptedKey(myCPin.PIN))
                                Case 0
                                    MsgBox(frm_CryptFile_DecryptOk)
                                    FileProcessed = True
                                    'ok
                                Case -1
                                    MsgBox(frm_CryptFile_Problem)
                                    FileProcessed = False
                                    'file vuoto
                                Case -2
                                    MsgBox(frm_CryptFile_FileInUse)
                                    FileProcessed = False
                                    'file utilizzato
                            End Select
                        Else
                            log.Error("Il file selezionato è vuoto")
                        End If
                    End If
                    ' In decrypt mode FileSource is the .mnk file, so the encrypted file is the
                    ' one deleted. Deletion happens only after a 0 result.
                    If cbDeleteFile.CheckState = CheckState.Checked AndAlso FileProcessed = True Then
                        System.IO.File.Delete(FileSource)
                    End If
                    ' The placeholder is not an existing file, so TextChanged disables the crypt
                    ' button and hides the checkbox.
                    txtFile.Text = frm_CryptFile_TxtNoFilePlain
                    Me.Visible = True
                End If
            End If
        Catch ex As Exception
            log.Error("#95# Catturata eccezione: " + ex.ToString + ControlChars.NewLine + "Sorgente eccezione: " + ex.StackTrace)
            MsgBox(frm_CryptFile_Problem)
            Me.Visible = True
        Finally
            ' se sono stato aperto dalla GUI per cliccare su un file mnk
            If btnChoiceFile.Enabled = False Then
                Me.Dispose()
            End If
        End Try
    End Sub

    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Each valid path re-checks the delete box, whatever the user chose earlier.
    ''' </summary>
    Private Sub txtFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFile.TextChanged
        Dim txt As String = txtFile.Text
        If System.IO.File.Exists(txt) Then
            cbDeleteFile.Visible = True
            cbDeleteFile.CheckState = CheckState.Checked
            Dim fi As New System.IO.FileInfo(txt)
            If fi.Extension.ToUpper = ".MNK" Then
                btnCrypt.Text = frm_CryptFile_Decrittografa
            Else
                btnCrypt.Text = frm_CryptFile_Crittografa
            End If
            btnCrypt.Enabled = True
        Else
            cbDeleteFile.Visible = False
            btnCrypt.Enabled = False
        End If
    End Sub

#End Region

End Class
