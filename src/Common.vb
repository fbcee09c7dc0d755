''' <summary>
''' Return values of the crypto and file helpers, as their doc comments give them.
''' </summary>
Public Module Common
    Public Const VB_NO_ERROR As Integer = 0
    Public Const VB_SUCCESS_RETURN As Integer = 0
    Public Const VB_ERROR_RETURN As Integer = -1
End Module

''' <summary>
''' Result codes of activation, backup and restore. The messages show a code times -10
''' (-7 shows as 70, frm_backup_msg_err_70), so each code is the number of its message over -10;
''' codes without a message number of their own take the value the code returns for them.
''' </summary>
Public Enum APP_ERR_CODE As Integer
    APP_ERR_OK = 0
    APP_ERR_RECORD_FOUND = 0
    APP_ERR_ACTIVE = 1
    APP_ERR_CERT_ORG_INSERTED = 2
    APP_ERR_CERT_ORG = 3
    APP_ERR_NOTIFY_OK = 4
    APP_ERR_CERT_NOPIN = 5
    APP_ERR_INIT = -1
    APP_ERR_IMPORTER = -1
    APP_ERR_NO_PIN_ENTERED = -2
    APP_ERR_ENROLL_CERT = -2
    APP_ERR_BACKUP_MNK = -2
    APP_ERR_RESTORE_SKI_SPC = -2
    APP_ERR_VERIFY_CERT = -3
    APP_ERR_BACKUP_CERT = -3
    APP_ERR_RESTORE_MFT = -3
    APP_ERR_VERIFY_PIN = -4
    APP_ERR_COPY_SKI_SPC = -4
    APP_ERR_RESTORE_FILE_MNK = -4
    APP_ERR_ERROR_PERMISSION = -5
    APP_ERR_ENCRYPT = -5
    APP_ERR_BACKUP_LICENSE = -5
    APP_ERR_DECRYPT = -6
    APP_ERR_COPY_FILE_MNK = -6
    APP_ERR_UNKNOWN = -7
    APP_ERR_RESTORE_UNKNOWN = -7
    APP_ERR_DB_GENERIC = -7
    APP_ERR_REC_AND_PLAY = -8
    APP_ERR_BACKUP_MFT = -8
    APP_ERR_RECORD_NOT_FOUND = -9
    APP_ERR_BACKUP_PIN = -10
    APP_ERR_ERROR = -10
    APP_ERR_WS = -10
    APP_ERR_NOT_FOUND = -11
    APP_ERR_CERT_NO_POLICY = -11
    APP_ERR_IMPORT = -12
    APP_ERR_DEVICE = -13
    APP_ERR_TOKEN_NOT_INSERT = -14
    APP_ERR_CODE_NOT_ACTIVED = -15
    APP_ERR_CERT_FULL = -16
    APP_ERR_NET = -17
End Enum

''' <summary>
''' Results of the Windows-logon install and uninstall. Install failures come back negated
''' (-GINA_FILE_ERROR_PWDERR); -99 and -100 belong to the callers.
''' </summary>
Public Class CConst
    Public Const GINA_FILE_ERROR_SUCCESS As Integer = 0
    Public Const GINA_FILE_ERROR_GENERALIE As Integer = -1
    Public Const GINA_FILE_ERROR_PWDERR As Integer = 2
    Public Const GINA_FILE_ERROR_FILE_NOT_PRIVELEDGES As Integer = -3
    Public Const GINA_FILE_INSTALLED_SOMEUSERS As Integer = 1
    Public Const GINA_FILE_INSTALLED_NOUSER As Integer = 2
    Public Const GINA_FILE_INSTALLED_MUSTREBOOT As Integer = 3
    Public Const GINA_FILE_UNINSTALLED As Integer = 4
    Public Const GINA_FILE_INSTALLED_NOTINSTALLREQUIREDPIN As Integer = 5
End Class

''' <summary>
''' Esito di Attivazione.AttivaCodice.
''' </summary>
Public Enum ResultAttiva As Integer
    OK = 0
End Enum

''' <summary>
''' Esito di frmRegister.VerificaCodiceLicenza: 0 continue, -1 the caller shows the generic problem.
''' </summary>
Public Enum BOAzioniRitorno As Integer
    Success = 0
    Fail_GenericError = -1
End Enum
