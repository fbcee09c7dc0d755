''' <summary>
''' Asks to confirm a backup or a restore (Modalita) and then holds its progress bar: after OK,
''' CBackupRestore shows the form again with the buttons disabled while the work runs. For the
''' server, CBackupRestore also sets what the server holds (NumeroMacroBackup, DataUltimoBackup);
''' a folder leaves them unset and the form does not show them. A restore of a server backup
''' with no macros cannot be confirmed, since it would only empty the macros folder.
''' </summary>
Public Class frmBackupRestore

    Public Enum MODE
        BACKUP
        RESTORE
    End Enum

    Public Modalita As MODE
    ''' <summary>
    ''' The macros on this computer.
    ''' </summary>
    Public NumeroMacroDataBase As Integer
    Private m_numeroMacroBackup As Integer
    Private m_dataUltimoBackup As Date
    ' True once the server's backup has been described.
    Private m_infoServer As Boolean

    ''' <summary>
    ''' The macros in the server's backup.
    ''' </summary>
    Public Property NumeroMacroBackup() As Integer
        Get
            Return m_numeroMacroBackup
        End Get
        Set(ByVal value As Integer)
            m_numeroMacroBackup = value
            m_infoServer = True
        End Set
    End Property

    ''' <summary>
    ''' The date of the server's backup; Date.MinValue when it has none.
    ''' </summary>
    Public Property DataUltimoBackup() As Date
        Get
            Return m_dataUltimoBackup
        End Get
        Set(ByVal value As Date)
            m_dataUltimoBackup = value
            m_infoServer = True
        End Set
    End Property

    Private Sub frmBackupRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        picInfo.Image = imgInfo
        Localize()
    End Sub

    Private Sub Localize()
        Dim esisteBackup As Boolean = m_numeroMacroBackup > 0 OrElse m_dataUltimoBackup <> Date.MinValue

        lblNumeroMacroLocali.Text = frm_Backup_NumeroMacroLocali & " " & NumeroMacroDataBase.ToString
        If esisteBackup Then
            lblDataUltimoBackup.Text = frm_Backup_DataUltimoBackup & " " & m_dataUltimoBackup.ToString
        Else
            lblDataUltimoBackup.Text = frm_Backup_DataUltimoBackup & " " & frm_Backup_NoBackup
        End If
        lblNumeroMacroBackup.Visible = m_infoServer
        lblDataUltimoBackup.Visible = m_infoServer

        If Modalita = MODE.BACKUP Then
            Me.Text = frm_backup_title
            lblText.Text = frm_backup_lbl
            lblNumeroMacroBackup.Text = frm_Backup_NumeroMacroBackup & " " & m_numeroMacroBackup.ToString
            lblInfo.Text = frm_Backup_msg_info
            ' The server keeps one backup, which the new one replaces.
            If m_infoServer AndAlso esisteBackup Then lblInfo.Text &= vbCrLf & frm_Backup_msg_Warning
            btnOk.Text = frm_backup_btn_ok
            btnAnnulla.Text = frm_backup_btn_annulla
        Else
            Me.Text = frm_restore_title
            lblText.Text = frm_restore_lbl
            lblNumeroMacroBackup.Text = frm_restore_macro_available & " " & m_numeroMacroBackup.ToString
            lblInfo.Text = ""
            If m_infoServer AndAlso m_numeroMacroBackup = 0 Then
                lblInfo.Text = frm_Restore_NoMacro
                btnOk.Enabled = False
            End If
            btnOk.Text = frm_restore_btn_ok
            btnAnnulla.Text = frm_restore_btn_annulla
        End If
        picInfo.Visible = Not lblInfo.Text.Equals("")
    End Sub

End Class
