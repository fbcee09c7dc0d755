' Starts the desktop application and holds its process-wide state: constants, shared service
' objects, branding images and icons, and the localized text strings that other code reads
' straight from this module. Main first registers a DLL and loads branding from a resource file
' next to the executable. When a file path is given on the command line, it runs only the file
' encryption dialog and then exits. Otherwise it logs the environment and refuses to start if
' another instance holds the named mutex or the program folder cannot be written; it then shows
' the tray icon, loads configuration, runs a one-shot intro program and hands control to CBelleno
' through Application.Run. Every exit path ends in CloseMnk, which removes the tray icon and
' splash and terminates the process.
Imports System.Windows.Forms
Imports log4net
Imports System.IO
Imports System.Diagnostics
Imports SHDocVw
Imports System.Resources
Imports Belleno.Sistema

''' <summary>
''' Module members are shared by the whole program, so forms and classes read and assign these
''' fields directly. The order in which Main fills them matters: images and product strings come
''' from LoadVersionResource, and configuration objects come from CaricamentoConfigurazione or from
''' the command-line branch of Main.
''' </summary>
Module main

#Region "Dichiarazione costanti"
    ''' <summary>
    ''' Separator written before and after the startup environment block in the log, so the header
    ''' of each run stands out from the lines around it.
    ''' </summary>
    Private Const logLine = "----------------------------------------------------------------------------------"

    ' String for MNK Encryption
    Public Const mnkCryptKey As String = "<MNK_CRYPT_KEY>"

    ' Directory Macro
    Private Const MACRO_FILE_DIR As String = "macros"

    ' Valore predefinito del PIN al momento della registrazione
    Public Const DEFAULT_PIN As String = "12345678"

    ''' <summary>
    ''' Logged at startup and copied into strApplicationVersion only just before Application.Run, so
    ''' any code that reads strApplicationVersion earlier sees Nothing.
    ''' </summary>
    Public Const APPLICATION_VERSION As String = "2.1"

    ' Mesi dell'anno, nell'ordine della lista dei mesi di frmDate
    Public Enum MESI
        ''' <summary>
        ''' Numbering starts at zero so that each value equals the zero-based index of its month in
        ''' a list; for example, Marzo is 2 and Dicembre is 11.
        ''' </summary>
        Gennaio = 0
        Febbraio
        Marzo
        Aprile
        Maggio
        Giugno
        Luglio
        Agosto
        Settembre
        Ottobre
        Novembre
        Dicembre
    End Enum
#End Region

#Region "Dichiarazione delle variabili"
    ' Definizione del logger per l'applicazione
    Private ReadOnly log As ILog = _
        LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

    ' Form per lo splash screen
    Public frmSplash As frmSplashScreen
    ' Percorso dei file contenenti le macro
    Public macroFilePath As String = System.Windows.Forms.Application.StartupPath & "\" & MACRO_FILE_DIR & "\"
    ' Oggetto che gestisce le configurazioni di Belleno
    Public configMnk As CConfig = Nothing
    ' Oggetto che gestisce le informazioni generiche
    Public GenericInfo As CGenericInfo = Nothing

    ' File XML di configurazione e informazioni generiche
    Private CONFIG_FILE As String = System.Windows.Forms.Application.StartupPath & "\config.dat"
    ''' <summary>
    ''' Public, unlike CONFIG_FILE; both the command-line branch and CaricamentoConfigurazione pass
    ''' this path to the CGenericInfo constructor.
    ''' </summary>
    Public GENERIC_INFO_XML As String = System.Windows.Forms.Application.StartupPath & "\GenericInfo.dat"
    ' Collezione delle macro
    Public macros As CMacroCollection
    ' Gestione del certificato e chiave privata (da smart card o disco)
    Public mnkCertificato As Belleno.Security.Certificato
    ' Gestione del PIN
    Public myCPin As CPin
    ' Dichiarazione variabile Token
    Public myToken As Belleno.Security.Feitian.TokenEPass1K

    ' State variable used to cancel imersonification of Default User
    Public cancelImpersonification As Boolean = False

    ' Nuovo utente da inserire/cancellare nella Gina di win
    Public newUserLoginName As String = ""
    Public newUserLoginPwd As String = ""
    Public newUserLoginDomain As String = ""

    ' Variabili dichiarate per aggirare overflow su ProcessMessage in ScriptTypeLib
    Public Structure strController
        ''' <summary>
        ''' Pairs an Integer handle with a frmController instance; this module declares the type but
        ''' never creates or stores a value of it.
        ''' </summary>
        Public Browserhandle As Integer
        Public form As frmController
    End Structure

    ' ID Processo Belleno
    Public masterPid As Integer

    Public activeLabel As String

    Public busyState As Boolean = False
    Public blnSalvaRegistrazione As Boolean = False


    ' Lista degli URL da nascondere
    Public urlHideList As CUrlHideList
    ' Lista degli URL forzati
    ' Allo start-up le URL acquisite dalle ricerche di Google
    ' Alla pulizia delle ricerche delle IE7
    Public urlForceList As CUrlForceList


    ''' <summary>
    ''' IntPtr.Zero is the starting value and means that no window handle has been stored yet.
    ''' </summary>
    Public lastFocusedHandle As IntPtr = System.IntPtr.Zero

    Public ShellWindowsHandler As ShellWindowsListener
    Public mWindowMessagingClass As HandleWinMessages
    Public AutoFilledInfoToPost As Boolean

    Public bPlainPassword As Boolean = False
    Public strPlainPassword As String = ""
    Public ControllerList As ArrayList
    ''' <summary>
    ''' Keeps the single-instance mutex referenced for the life of the process once PrevInstance has
    ''' acquired it. If it were a local variable, the object could be finalized, its handle closed
    ''' and ownership lost, which would let a second instance start.
    ''' </summary>
    Private objMutex As System.Threading.Mutex

    Public SessionCL As String
    Public SessionEmail As String

    Public isProdActivation As Boolean = False

#End Region

#Region "Variabili Globale"
    ''' <summary>
    ''' Filled from APPLICATION_VERSION in Main just before the main context starts; it is Nothing
    ''' until then.
    ''' </summary>
    Public strApplicationVersion As String
    ''' <summary>
    ''' Read from the ProductName resource. Main uses it as the tray tooltip and in the
    ''' disk-protection message.
    ''' </summary>
    Public strProductName As String
    ''' <summary>
    ''' Main compares this value with one fixed label to decide whether to show the splash screen;
    ''' every other branding starts without it.
    ''' </summary>
    Public strLabelCompany As String
    ''' <summary>
    ''' These URL and address strings are read from resources of the same names in
    ''' LoadVersionResource. A missing key leaves the field Nothing, because GetString returns
    ''' Nothing for absent names.
    ''' </summary>
    Public strDefaultBuyUrl As String
    Public strDefaultEmailSupport As String
    Public strEmailTrial As String
    Public strPerfmonUrl As String
    Public strInitTokenUrl As String
    Public strAssistenzaUrl As String
    Public idPartner As Integer
    Public prefissoLogin As String

    '--- IMMAGINI
    Public imgBarraEasy As Image
    ''' <summary>
    ''' Every image and icon in this region is set only by LoadVersionResource, in declaration
    ''' order. If that call fails partway, the fields after the failing resource stay Nothing.
    ''' </summary>
    Public imgBarraMedium As Image
    Public imgBarraNoPin As Image
    Public imgBarraStrong As Image
    Public imgClose As Image
    Public imgError As Image
    Public icoForm As Icon
    Public imgForm As Image
    Public imgInfo As Image
    Public imgLogoAbout As Image
    Public imgLogoTrial As Image
    '--- ICONE
    Public iconDefault As Icon
    ''' <summary>
    ''' iconOff is the first image the tray icon shows. iconPlay and iconRec come from the same
    ''' resource file as separate icon handles.
    ''' </summary>
    Public iconOff As Icon
    Public iconPlay As Icon
    Public iconRec As Icon

    '--- IMMAGINI   
    Public imgToolbarLittle As Image
    ''' <summary>
    ''' Drawn by Main as the splash background when the branding matches; it is unused otherwise.
    ''' </summary>
    Public imgSplash As Image
    Public imgWarning As Image

    '--- ICONE
    Public imgSalva As Icon

    '--- IMMAGINI
    Public imgBGSmartPanel As Image
    '--- ICONE
    Public imgHideSmartPanel As Icon

    '--- IMMAGINI
    Public imgAlririo As Image

    '--- ICONE
    Public mnkIcon As NotifyIcon


#Region "Definizione delle variabili di lingua"
    ''' <summary>
    ''' Localized texts shown by forms and message boxes. This module never assigns them, and Main
    ''' reads them only after a CLocalizzazione.LoadLanguage call, as with msg_Main_DiskProtected
    ''' and frm_Agent_msg_Pin_Regenerate. Until a language is loaded, they are Nothing.
    ''' </summary>
    Public msg_Tv_databaseaccessi As String
    Public msg_Main_InsertToken As String
    Public msg_Belleno_Closing As String
    Public reg_CrittografiaBelleno As String
    Public msg_Main_Permission As String
    Public msg_Main_DiskProtected As String
    Public msg_LiveUpdate1 As String
    Public msg_LiveUpdate2 As String
    Public msg_LiveUpdate3 As String

    Public frm_about_lnk_Cert_Info As String
    Public frm_about_lbl_Disclaimer As String
    Public frm_about_lbl_Title As String
    Public frm_about_btn_Ok As String

    Public frm_Agent_InstallToolbar As String
    Public frm_Agent_UninstallToolbar As String


    Public frm_Agent_CannotLoading As String
    Public frm_Agent_Email_Sended As String
    Public frm_Agent_WrongAddress As String
    Public frm_Agent_WrongLogin As String
    Public frm_Agent_DriverProblem As String
    Public frm_Agent_SmartcardProblem As String
    Public frm_Agent_WaitRequest As String
    Public frm_Agent_ToolbarInstalled As String
    Public frm_Agent_ToolbarUninstalled As String
    Public frm_Agent_lbl_Instruction_Title As String
    Public frm_Agent_lbl_Instr_Start_Rec As String
    Public frm_Agent_lbl_Instr_Stop_Rec As String

    Public frm_Agent_grp_Login_Data As String
    Public frm_Agent_btn_Del_Macro As String
    Public frm_Agent_btn_Edit_Macro As String

    Public frm_Agent_btn_About As String

    Public frm_Agent_btn_Hide As String

    ' ToolBar bottone note
    Public frm_Agent_btnNote_add As String
    Public frm_Agent_btnNote_show As String

    Public frm_Agent_msg_Pin_Regenerate As String
    Public frm_Agent_msg_Config_Recover As String
    Public frm_Agent_msg_Software_Mode As String
    Public frm_Agent_msg_Corrupted_Language As String

    Public frm_agent_check_connection_error As String
    Public frm_Agent_msg_NomeMacroPresente1 As String
    Public frm_Agent_msg_NomeMacroPresente2 As String

    Public frm_Agent_msg_WrongCertPwd As String
    Public frm_agent_msg_NoImportWithoutPwd As String


    Public frm_Agent_msg_Attivazione_OK As String
    Public frm_Agent_msg_Attivazione_UsrPwdWrong As String
    Public frm_Agent_msg_Attivazione_NumberException As String
    Public frm_Agent_msg_Attivazione_TokenNotInsert As String
    Public frm_Agent_msg_Attivazione_Error As String
    Public frm_Agent_msg_Attivazione_Contact As String
    Public frm_Agent_msg_Attivazione_TokenFull As String
    Public frm_Agent_msg_Attivazione_StartInit As String
    Public frm_Agent_msg_Attivazione_CodeNotActivated As String
    Public frm_Agent_msg_Attivazione_ErrorNumber As String
    Public frm_Agent_msg_Attivazione_Error130 As String
    Public frm_Agent_msg_Attivazione_Error170 As String

    Public frm_belleno_tb_nuovo As String
    Public frm_belleno_tb_cancella As String
    Public frm_belleno_tb_salva As String
    Public frm_belleno_tb_modifica As String
    Public frm_belleno_tb_certificati As String
    Public frm_belleno_tb_databaseaccessi As String
    Public frm_belleno_tb_identitadigitale As String
    Public frm_belleno_tb_appuntidicalcolo As String
    Public frm_belleno_tb_noteditesto As String

    Public frm_belleno_mn_visualizza As String
    Public frm_belleno_mn_temi As String
    Public frm_belleno_mn_toolbar As String

    Public frm_belleno_tab_config_toolbar_gpboxBL As String
    Public frm_belleno_tab_config_toolbar_gpboxFL As String
    Public frm_belleno_info_forzatura As String

    Public frm_belleno_mn_listview As String
    Public frm_belleno_mn_treeview As String

    Public frm_belleno_mn_iconeextrapiccole As String
    Public frm_belleno_mn_iconepiccole As String
    Public frm_belleno_mn_iconemedie As String
    Public frm_belleno_mn_iconelarghe As String
    Public frm_belleno_mn_iconeextralarghe As String
    Public frm_belleno_mn_visualizzatestitoolbar As String

    Public frm_belleno_util_Winlogin As String
    Public frm_belleno_util_BackupRestore As String
    Public frm_belleno_util_Crittografia As String

    Public frm_belleno_hlp_StartGuide As String

    Public msg_delete_node As String
    Public msg_delete_node_fail As String
    Public msg_tv_delete_node As String
    Public msg_tv_save As String

    Public frm_belleno_tab_config_main As String
    Public frm_belleno_tab_config_toolbar As String
    Public frm_belleno_panel_macro_gpdatimacro As String
    Public frm_belleno_panel_macro_indinternet As String
    Public frm_belleno_panel_macro_datareg As String
    Public frm_belleno_panel_macro_orareg As String
    Public frm_belleno_panel_macro_nomemapp As String
    Public frm_belleno_panel_macro_nomemacro As String
    Public frm_belleno_panel_macro_visualizzapwd As String
    ' definizione dialog note editor
    Public frm_belleno_panel_macro_note As String

    Public frm_Agent_dataGrid_macro_time As String
    Public frm_Agent_dataGrid_macro_name As String
    Public frm_Agent_dataGrid_app_name As String
    Public frm_Agent_dataGrid_macro_url As String
    Public frm_Agent_datagrid_tooltip_doubleclick As String
    Public frm_Agent_datagrid_Numero_Macro As String
    ' dichiarazione dialog note editor
    Public frm_Agent_dataGrid_note As String

    Public frm_Agent_ImportPFX_Success As String
    Public frm_Agent_ImportPFX_TokenFull As String
    Public frm_Agent_ImportPFX_NoLoaded As String

    Public frm_Agent_msg_confirm_delete As String
    Public frm_Agent_msg_error_db_corrupted As String
    Public frm_Agent_msg_error_rec_macro_disabled As String
    Public frm_Agent_msg_error_decrypt As String
    Public frm_Agent_msg_error_Init_Certificate As String
    Public frm_Agent_msg_error_Init_Certificate_No_Connection As String
    Public frm_Agent_msg_error_wrong_driver As String
    Public frm_Agent_msg_error_token_access As String
    Public frm_Agent_msg_error_register_hotkey As String
    Public frm_Agent_msg_error_corrupted_macro As String
    Public frm_Agent_msg_error_macro_lenght As String
    Public frm_Agent_msg_error_Gina_ReInstall As String
    Public frm_Agent_msg_error_Bad_user As String
    Public frm_Agent_msg_error_token_absent As String
    Public frm_Agent_msg_error_No_Acrobat As String

    ' INSTALLAZIONE GINA DI WINDOWS LOGON
    Public frm_Agent_msg_error_gina_install As String
    Public frm_Agent_msg_ok_gina_install As String

    ' DISINSTALLO GINA DI WIN LOGON
    Public frm_Agent_msg_error_gina_uninstall As String
    Public frm_Agent_msg_ok_gina_uninstall As String

    Public frm_Agent_msg_error_gina_NoUser As String
    Public frm_Agent_msg_error_gina_NoUser_Reboot As String


    Public frm_Agent_bln_err_hotkey_msg As String
    Public frm_Agent_bln_err_hotkey_title As String
    Public frm_Agent_bln_play_start_msg As String
    Public frm_Agent_bln_play_start_title As String
    Public frm_Agent_bln_rec_start_msg As String
    Public frm_agent_bln_rec_start_msg2 As String
    Public frm_Agent_bln_rec_start_title As String
    Public frm_Agent_bln_rec_warning_msg As String
    Public frm_Agent_bln_rec_warning_title As String
    Public frm_Agent_bln_rec_forbidden_msg As String
    Public frm_Agent_bln_rec_forbidden_title As String
    Public frm_Agent_bln_login_force_msg As String
    Public frm_Agent_bln_login_force_title As String
    Public frm_Agent_bln_err_login_force_msg As String
    Public frm_Agent_bln_err_login_force_title As String
    Public frm_Agent_bln_rec_force_msg As String
    Public frm_Agent_bln_rec_force_title As String
    Public frm_Agent_bln_rec_busy_msg As String
    Public frm_Agent_bln_rec_busy_title As String
    Public frm_Agent_bln_rec_abort_msg As String
    Public frm_Agent_bln_rec_abort_title As String
    Public frm_Agent_bln_play_abort_msg As String
    Public frm_Agent_bln_play_abort_title As String
    Public frm_Agent_bln_No_Users_Title As String
    Public frm_Agent_bln_No_Users_Text As String
    Public frm_Agent_bln_err_token As String

    Public frm_Agent_mnu_Show As String
    Public frm_Agent_mnu_IdentitaDigitale As String
    Public frm_Agent_mnu_Rec As String
    Public frm_Agent_mnu_Force_Login As String
    Public frm_Agent_mnu_Disable As String
    Public frm_Agent_mnu_Enable As String
    Public frm_Agent_mnu_Pin_Change As String
    Public frm_Agent_mnu_Setup As String
    Public frm_Agent_mnu_Info As String
    Public frm_Agent_mnu_Support As String
    Public frm_Agent_mnu_close As String
    Public frm_Agent_mnu_utility As String
    Public frm_Agent_mnu_Backup As String
    Public frm_Agent_mnu_Restore As String
    Public frm_Agent_mnu_WinLogon_Enable As String
    Public frm_Agent_mnu_WinLogon_Disable As String
    Public frm_Agent_mnu_WinLogon_Manage As String
    Public frm_Agent_mnu_DisplayNews As String
    Public frm_Agent_mnu_Manual As String
    Public frm_Agent_mnu_DisplayIntro As String
    Public frm_Agent_mnu_CryptFile As String
    Public frm_Agent_mnu_Gina As String
    Public frm_Agent_mnu_Configure As String
    Public frm_Agent_mnu_Help As String
    Public frm_Agent_mnu_Guida As String
    Public frm_Agent_mnu_ImportPFX As String

    Public frm_Help_Assistenza As String
    Public frm_Help_Device_Manager As String
    Public frm_Help_Digital_Certificate As String
    Public frm_Help_Log As String

    ' frm_Agent_Thread_Waiting
    Public frm_Agent_Thread_Waiting As String

    ' frmEditMacro
    Public frm_Edit_Macro_txt_EditNomeMacro As String
    Public frm_Edit_Macro_lbl_EditMacroName As String
    Public frm_Edit_Macro_btn_OK As String
    Public frm_Edit_Macro_btn_Annulla As String

    'frmPIN
    Public frm_PIN_lbl_pin_left_Message As String
    Public frm_PIN_lbl_pin_locked_Message As String
    Public frm_PIN_lbl_Insert_Pin As String
    Public frm_PIN_btn_Insert_Pin_OK As String
    Public frm_PIN_btn_Insert_Pin_Annulla As String
    Public frm_PIN_msg_Pin_Expired As String
    Public frm_PIN_msg_Close_App As String
    Public frm_PIN_msg_Wrong_PIN As String
    Public frm_PIN_msg_Warning_Title As String
    Public frm_PIN_msg As String
    Public frm_PIN_msg1 As String

    Public frm_PIN_Errato_lbl_pin_left_Message As String
    Public frm_PIN_Errato_lbl_pin_center_Message As String
    Public frm_PIN_Errato_lbl_pin_right_Message As String

    Public frm_Pin_Errato_Request As String
    Public frm_Pin_Scaduto_Request As String

    'frm_change_Pin
    Public frm_change_PIN_title As String
    Public frm_change_PIN_lbl_Old_Pin As String
    Public frm_change_PIN_lbl_New_Pin As String
    Public frm_change_PIN_lbl_Pin_Confirm As String
    Public frm_change_PIN_btn_OK As String
    Public frm_change_PIN_btn_Annulla As String
    Public frm_change_PIN_lbl_Warning As String

    Public frm_change_PIN_msg_pin_too_short As String
    Public frm_change_PIN_msg_change_in_progress As String
    Public frm_change_PIN_msg_pin_different As String
    Public frm_change_PIN_msg_Change_Pin_Error As String
    Public frm_change_PIN_msg_Change_Pin_OK As String
    Public frm_change_PIN_msg_Pin_Locked As String
    Public frm_change_PIN_msg_Pin_Left As String
    Public frm_change_PIN_msg_Pin_Expired As String
    Public frm_change_PIN_msg_Wrong_PIN As String
    Public frm_change_PIN_msg_No_Default_PIN As String

    Public frm_change_PIN_typechars As String
    Public frm_change_PIN_NroChars As String
    Public frm_Change_Pin_Easy As String
    Public frm_Change_Pin_Strong As String

    Public frm_change_PIN_Backup1 As String
    Public frm_change_PIN_Backup2 As String
    Public frm_change_PIN_Backup3 As String
    Public frm_change_PIN_Info As String

    ' frm_backup
    Public frm_backup_msg_ok As String
    Public frm_backup_msg_err_10 As String
    Public frm_backup_msg_err_20 As String
    Public frm_backup_msg_err_30 As String
    Public frm_backup_msg_err_40 As String
    Public frm_backup_msg_err_50 As String
    Public frm_backup_msg_err_60 As String
    Public frm_backup_msg_err_70 As String
    Public frm_backup_msg_err_80 As String
    Public frm_backup_msg_err_90 As String
    Public frm_backup_msg_err_100 As String
    Public frm_Backup_msg_PermissionError As String

    Public frm_backup_title As String
    Public frm_backup_lbl As String
    Public frm_backup_btn_ok As String
    Public frm_backup_btn_annulla As String
    Public frm_backup_MacrosNotSaved As String

    Public frm_Backup_NumeroMacroLocali As String
    Public frm_Backup_NumeroMacroBackup As String
    Public frm_Backup_DataUltimoBackup As String
    Public frm_Backup_NoBackup As String
    Public frm_Backup_msg_info As String
    Public frm_Backup_msg_Warning As String

    ' frm_restore
    Public frm_restore_msg_ok As String
    Public frm_restore_msg_err_10 As String
    Public frm_restore_msg_err_20 As String
    Public frm_restore_msg_err_30 As String
    Public frm_restore_msg_err_40 As String
    Public frm_restore_msg_err_50 As String
    Public frm_restore_msg_err_60 As String
    Public frm_restore_msg_err_70 As String
    Public frm_restore_msg_err_80 As String
    Public frm_restore_msg_err_90 As String
    Public frm_restore_msg_err_100 As String
    Public frm_restore_msg_err_110 As String

    Public frm_restore_title As String
    Public frm_restore_lbl As String
    Public frm_restore_macro_available As String
    Public frm_restore_btn_ok As String
    Public frm_restore_btn_annulla As String

    Public frm_Restore_NoMacro As String

    ' frm_setup
    Public frm_Setup_Title As String
    Public frm_Setup_lbl_Hotkeys As String

    Public frm_Setup_lbl_Start_Rec As String
    Public frm_Setup_lbl_Stop_Rec As String
    Public frm_Setup_lbl_Timer_Pin As String
    Public frm_Setup_lbl_Timer_Process As String

    Public frm_Setup_lbl_playback_speed As String
    Public frm_Setup_lbl_slow_speed As String
    Public frm_Setup_lbl_normal_speed As String
    Public frm_Setup_lbl_fast_speed As String
    Public frm_Setup_lbl_language As String
    Public frm_Setup_chk_IE_URL_Expire As String
    Public frm_Setup_chk_Macro_Rec_Warning As String
    Public frm_Setup_chk_StartUpWindows As String
    Public frm_Setup_chk_SaveOnWeb As String

    Public frm_Setup_btn_Close As String
    Public frm_Setup_btn_Annulla As String
    Public frm_Setup_btn_Pin As String
    Public frm_Setup_btn_Active_Monitor As String
    Public frm_Setup_msg_err_hotkey As String

    'frm_Dialog_Rec

    Public frm_Dialog_Rec_title As String
    Public frm_Dialog_Rec_lbl_RecMessage As String
    Public frm_Dialog_Rec_btn_Wizard_1 As String
    Public frm_Dialog_Rec_btn_Wizard_2 As String
    Public frm_dialog_rec_btn_Annulla As String
    Public frm_Dialog_Rec_lbl_StdMessage As String
    Public frm_Dialog_Rec_lbl_LabelMessage As String

    'frm_Warning_Rec
    Public frm_Warning_Rec_title As String
    Public frm_Warning_Rec_lbl_RecMessage As String
    Public frm_Warning_Rec_btn_Wizard_1 As String
    Public frm_Warning_Rec_btn_Wizard_2 As String
    Public frm_Warning_Rec_btn_Annulla As String
    Public frm_Warning_Rec_lbl_WarningMessage As String
    Public frm_Warning_Rec_lbl_LabelMessage As String

    'frmUpdater
    Public frm_Updater_title As String
    Public frm_Updater_btn_Annulla As String
    Public frm_agent_msg_Update_Available1 As String
    Public frm_agent_msg_Update_Available2 As String
    Public frm_Agent_msg_DownloadingText As String

    ' Change User
    Public frm_Change_User_Title As String
    Public frm_Change_User_lbl_Message As String
    Public frm_Change_User_lbl_User As String
    Public frm_Change_User_lbl_Pwd As String
    Public frm_Change_User_lbl_Domain As String
    Public frm_Change_User_btn_Ok As String
    Public frm_Change_User_btn_Annulla As String
    Public frm_Change_User_msg_complete_fields As String
    Public frm_Change_User_invalid_user As String
    Public frm_Change_User_wrong_user As String

    ' Gina Manager
    Public frm_Gina_Manager_cln_User As String
    Public frm_Gina_Manager_cln_Domain As String
    Public frm_Gina_Manager_Title As String
    Public frm_Gina_Manager_lbl_Message As String
    Public frm_Gina_Manager_lbl_User As String
    Public frm_Gina_Manager_lbl_Pwd As String
    Public frm_Gina_Manager_lbl_Domain As String
    Public frm_Gina_Manager_btn_Ok As String
    Public frm_Gina_Manager_btn_Annulla As String
    Public frm_Gina_Manager_btn_New As String
    Public frm_Gina_Manager_btn_Save As String
    Public frm_Gina_Manager_btn_Del As String
    Public frm_Gina_Manager_btn_Refresh As String

    Public frm_Gina_Manager_msg_complete_fields As String
    Public frm_Gina_Manager_msg_user_save_ok As String
    Public frm_Gina_Manager_msg_user_save_error As String
    Public frm_Gina_Manager_msg_user_del_ok As String
    Public frm_Gina_Manager_msg_user_del_error As String
    Public frm_Gina_Manager_msg_no_more_users As String
    Public frm_Gina_Manager_User_Present As String
    Public frm_Gina_Manager_No_Insert As String
    Public frm_Gina_Manager_NoDeleteUser As String
    Public frm_Gina_Manager_PasswordNonCoincidenti As String

    ' Tipo Trial
    Public trial_Expired As String
    Public trial_Will_Expire1 As String
    Public trial_Will_Expire2 As String

    ' Reboot
    Public frm_Reboot_Title As String
    Public frm_Reboot_lblText As String
    Public frm_Reboot_rbReboot As String
    Public frm_Reboot_rbNoReboot As String

    ' Reboot
    Public frm_Sure_Title As String
    Public frm_Sure_lblText As String
    Public frm_Sure_btnSi As String
    Public frm_Sure_btnNo As String

    ' frm_NewFeatures
    Public frm_NewFeatures_Title As String
    Public frm_NewFeatures_chkVisualizza As String

    ' frm_ErrorBackup
    Public frm_ErrorBackup_Title As String
    Public frm_ErrorBack_TitleError As String
    Public frm_ErrorBackup_InfoText As String
    Public frm_ErrorBackup_LinkHTTPS As String

    ' Belleno.bln_Trials_Left
    Public bln_Trials_Left_Title As String
    Public bln_Trials_Left_Text1 As String
    Public bln_Trials_Left_Text2 As String

    ' RunOnce
    Public msg_RunOnce_NeedReboot As String
    Public msg_RunOnce_NeedDisable As String

    ' frmSceltaMacro
    Public frmSceltaMacro_TitoloFinestra As String
    Public frmSceltaMacro_text1 As String
    Public frmSceltaMacro_text2 As String

    ' CryptFile pre-load Belleno
    Public frm_CryptFile_TxtNoFilePlain As String
    Public frm_CryptFile_Decrittografa As String
    Public frm_CryptFile_Crittografa As String
    Public frm_CryptFile_Fine As String
    Public frm_CryptFile_Choice As String
    Public frm_CryptFile_CryptOk As String
    Public frm_CryptFile_DecryptOk As String
    Public frm_CryptFile_Problem As String
    Public frm_CryptFile_Balloon As String
    Public frm_CryptFile_DeleteFile As String
    Public frm_CryptFile_FileInUse As String

    ' Scelta Modalità
    Public frm_ChoiceMethod_Description As String
    Public frm_ChoiceMethod_Title As String
    Public frm_ChoiceMethod_Btn1 As String
    Public frm_ChoiceMethod_Btn2 As String
    Public frm_ChoiceMethod_Text As String

    ' Frm Nota
    Public frm_Nota_Title As String
    Public frm_Nota_Description1 As String
    Public frm_Nota_Description2 As String

    'PopUp conferme password
    Public frm_ConfermaPassword_Title As String
    Public frm_ConfermaPassword_Description As String

    ' PopUp previsti per il retry
    Public frm_Retry_Title As String
    Public frm_Retry_Description1 As String
    Public frm_Retry_Description2 As String
    Public frm_Retry_Description3 As String
    Public frm_Retry_btnTry As String
    Public frm_Retry_btnOk As String

    ' PopUp No Certificato Trovato
    Public frm_NoCertFound_Title As String
    Public frm_NoCertFound_btnRiprova As String
    Public frm_NoCertFound_btnAttiva As String
    Public frm_NoCertFound_Description1 As String
    Public frm_NoCertFound_Description2 As String

    ' PopUp attivazione
    Public frm_Attivazione_Description1 As String
    Public frm_Attivazione_Description2 As String
    Public frm_Attivazione_SubDescription As String
    Public frm_Attivazione_NotRemember As String
    Public frm_Attivazione_Click As String
    Public frm_Attivazione_NeedTime1 As String
    Public frm_Attivazione_NeedTime2 As String
    Public frm_Attivazione_btnDownloadCertificato As String
    Public frm_Attivazione_Send As String
    Public frm_Attivazione_Email As String

    ' PopUp Attesa
    Public frm_Waiting_Description As String
    Public frm_Waiting_Time As String
    Public frm_Waiting_Error As String

    ' PopUp inserimento seriali
    Public frm_Seriali_Description As String
    Public frm_Seriali_lblSupport As String
    Public frm_Seriali_Spiegazione As String
    ' PopUp Token Assente
    Public frm_NoTokenFound_Description As String

    ' PopUp import pfx
    Public frm_ImportPFX_Description As String
    Public frm_ImportPFX_btnImporta As String
    Public frm_ImportPFX_btnChoice As String

    ' PopUp input password
    Public frm_InputPwd_Description As String

    ' Profilo Personale
    Public frm_ProfiloPersonale_SaveMsg As String
    Public frm_ProfiloPersonale_NewMsg As String
    Public frm_ProfiloPersonale_DeleteMsg As String
    Public frm_ProfiloPersonale_ImpossibleDeleteMsg As String
    Public frm_ProfiloPersonale_SaveOk As String
    Public frm_ProfiloPersonale_MaxItem As String
    Public frm_ProfiloPersonale_WrongEmail As String
    Public frm_ProfiloPersonale_ToSave As String
    Public frm_ProfiloPersonale_InsertName As String
    Public frm_ProfiloPersonale_Error As String

    Public frm_ProfiloPersonale_DataScadenza As String
    Public frm_ProfiloPersonale_DataEmissione As String
    Public frm_ProfiloPersonale_PUK As String
    Public frm_ProfiloPersonale_PIN As String
    Public frm_ProfiloPersonale_Titolo As String
    Public frm_ProfiloPersonale_Passaporto As String
    Public frm_ProfiloPersonale_Patente As String
    Public frm_ProfiloPersonale_CodiceFiscale As String
    Public frm_ProfiloPersonale_IDNumeroCarta As String
    Public frm_ProfiloPersonale_Reddito As String
    Public frm_ProfiloPersonale_LuogoNascita As String
    Public frm_ProfiloPersonale_DataNascita As String
    Public frm_ProfiloPersonale_Sesso As String
    Public frm_ProfiloPersonale_Numero As String
    Public frm_ProfiloPersonale_UtenteAOL As String
    Public frm_ProfiloPersonale_MSNID As String
    Public frm_ProfiloPersonale_YahooID As String
    Public frm_ProfiloPersonale_CercaPersone As String
    Public frm_ProfiloPersonale_Cellulare As String
    Public frm_ProfiloPersonale_TelefonoAbitazione As String
    Public frm_ProfiloPersonale_Telefono As String
    Public frm_ProfiloPersonale_Qualifica As String
    Public frm_ProfiloPersonale_Cognome As String
    Public frm_ProfiloPersonale_SecondoNome As String
    Public frm_ProfiloPersonale_Nome As String
    Public frm_ProfiloPersonale_Risposta As String
    Public frm_ProfiloPersonale_DomandaControlloPassword As String
    Public frm_ProfiloPersonale_Indirizzo As String
    Public frm_ProfiloPersonale_SimboloBorsa As String
    Public frm_ProfiloPersonale_PartitaIVA As String
    Public frm_ProfiloPersonale_IDContributoAziendale As String
    Public frm_ProfiloPersonale_LocalitaRegistrazioneAziendale As String
    Public frm_ProfiloPersonale_NumeroRegistrazioneAziendale As String
    Public frm_ProfiloPersonale_SitoWeb As String
    Public frm_ProfiloPersonale_NumeroVerde As String
    Public frm_ProfiloPersonale_Divisione As String
    Public frm_ProfiloPersonale_Azienda As String
    Public frm_ProfiloPersonale_Provincia As String
    Public frm_ProfiloPersonale_Citta As String
    Public frm_ProfiloPersonale_BankPINCode As String
    Public frm_ProfiloPersonale_TitolareConto As String
    Public frm_ProfiloPersonale_TassoInteresse As String
    Public frm_ProfiloPersonale_Banca As String
    Public frm_ProfiloPersonale_Filiale As String
    Public frm_ProfiloPersonale_Tipologia As String
    Public frm_ProfiloPersonale_Conto As String
    Public frm_ProfiloPersonale_LimiteCredito As String
    Public frm_ProfiloPersonale_TelefonoServiziUtenti As String
    Public frm_ProfiloPersonale_NomeSullaCarta As String
    Public frm_ProfiloPersonale_ValidaDal As String
    Public frm_ProfiloPersonale_ValidaFinoAl As String
    Public frm_ProfiloPersonale_CodiceValidazione As String
    Public frm_ProfiloPersonale_Carta As String
    Public frm_ProfiloPersonale_ListaNomiRegistrati As String
    Public frm_ProfiloPersonale_Manutenzione As String
    Public frm_ProfiloPersonale_DataUltimoIntervento As String
    Public frm_ProfiloPersonale_KmUltimoTagliando As String
    Public frm_ProfiloPersonale_lDataUltimoTagliando As String
    Public frm_ProfiloPersonale_Officina As String
    Public frm_ProfiloPersonale_Nazione As String
    Public frm_ProfiloPersonale_Assicurazione As String
    Public frm_ProfiloPersonale_ImportoAnnuale As String
    Public frm_ProfiloPersonale_DataSottoscrizione As String
    Public frm_ProfiloPersonale_Polizza As String
    Public frm_ProfiloPersonale_Agente As String
    Public frm_ProfiloPersonale_Compagnia As String
    Public frm_ProfiloPersonale_ListaAutoMoto As String
    Public frm_ProfiloPersonale_TasseBolli As String
    Public frm_ProfiloPersonale_TassaCircolazione As String
    Public frm_ProfiloPersonale_Veicolo As String
    Public frm_ProfiloPersonale_Leasing As String
    Public frm_ProfiloPersonale_ImportoAcquisto As String
    Public frm_ProfiloPersonale_Telaio As String
    Public frm_ProfiloPersonale_Modello As String
    Public frm_ProfiloPersonale_Marca As String
    Public frm_ProfiloPersonale_DatiCasa As String
    Public frm_ProfiloPersonale_Scadenza As String
    Public frm_ProfiloPersonale_RataCondominio As String
    Public frm_ProfiloPersonale_SpeseCondominiali As String
    Public frm_ProfiloPersonale_TassaCasa As String
    Public frm_ProfiloPersonale_MutuoAffitto As String
    Public frm_ProfiloPersonale_Casa As String
    Public frm_ProfiloPersonale_Identificativi As String
    Public frm_ProfiloPersonale_Notaio As String
    Public frm_ProfiloPersonale_NumeroAtto As String
    Public frm_ProfiloPersonale_DataAcquisto As String
    Public frm_ProfiloPersonale_ListaCase As String
    Public frm_ProfiloPersonale_Assicurazioni As String
    Public frm_ProfiloPersonale_ListaAssicurazioniCasa As String
    Public frm_ProfiloPersonale_Amministratori As String
    Public frm_ProfiloPersonale_Amministratore As String
    Public frm_ProfiloPersonale_lNomeSocieta As String
    Public frm_ProfiloPersonale_ListaAmministratori As String
    Public frm_ProfiloPersonale_ListaNomiAssicurazioni As String
    Public frm_ProfiloPersonale_Mnemonico As String
    Public frm_ProfiloPersonale_ListaNomiPersone As String
    Public frm_ProfiloPersonale_CartaIdentita As String
    Public frm_ProfiloPersonale_Persona As String
    Public frm_ProfiloPersonale_Business As String
    Public frm_ProfiloPersonale_Indirizzi As String
    Public frm_ProfiloPersonale_ContoBancario As String
    Public frm_ProfiloPersonale_CartaCredito As String
    Public frm_ProfiloPersonale_AutoMoto As String
    Public frm_ProfiloPersonale_DettagliCasa As String
    Public frm_ProfiloPersonale_DettagliAssicurazione As String
    Public frm_ProfiloPersonale_DettagliAmministratore As String
    Public frm_ProfiloPersonale_Membri As String
    Public frm_ProfiloPersonale_NomeVeicolo As String
    Public frm_ProfiloPersonale_NotPresent As String
    Public frm_ProfiloPersonale_Sig As String
    Public frm_ProfiloPersonale_SigRa As String
    Public frm_ProfiloPersonale_SigNa As String
    Public frm_ProfiloPersonale_Dr As String
    Public frm_ProfiloPersonale_Prof As String
    Public frm_ProfiloPersonale_Ing As String
    Public frm_ProfiloPersonale_Lic As String

    Public frm_ProfiloPersonale_SexM As String
    Public frm_ProfiloPersonale_SexF As String

    Public frm_ProfiloPersonale_ContoCorrente As String
    Public frm_ProfiloPersonale_ContoRisparmio As String

    ' Date Text
    Public frm_Date_DefaultDay As String
    Public frm_Date_DefaultMonth As String
    Public frm_Date_DefaultYear As String
    Public frm_Date_Gennaio As String
    Public frm_Date_Febbraio As String
    Public frm_Date_Marzo As String
    Public frm_Date_Aprile As String
    Public frm_Date_Maggio As String
    Public frm_Date_Giugno As String
    Public frm_Date_Luglio As String
    Public frm_Date_Agosto As String
    Public frm_Date_Settembre As String
    Public frm_Date_Ottobre As String
    Public frm_Date_Novembre As String
    Public frm_Date_Dicembre As String
    Public frm_Date_NotValid As String
    Public frm_Date_Description As String

    ' Frm Money
    Public frm_Money_description As String

    ' Frm Plain Password
    Public frm_PlainPassword_Description As String

    ' MessageBox Cellulare
    Public msg_Mobile_NotManagedException As String
    Public msg_Mobile_ErrorOpenStorage As String
    Public msg_Mobile_ErrorPwd As String
    Public msg_Mobile_ErrorCertificate As String
    Public msg_Mobile_Exception As String

    ' Frm AutoSubmit
    Public frm_AutoSubmit_chkfill As String
    Public frm_AutoSubmit_title As String

    ' Frm_AskTB
    Public frm_AskTB_title As String
    Public frm_AskTB_description1 As String
    Public frm_AskTB_description2 As String
    Public frm_AskTB_description3 As String
    Public frm_AskTB_question As String
    Public frm_AskTB_ckNoView As String
    Public frm_AskTB_information As String

    ' Frm_InfoOldMacro
    Public frm_InfoOldMacro_title As String

    ' Frm_SalvaUrl
    Public frm_Salvaurl_macroEsiste As String

    ' Tasti Generici
    Public str_Cancella As String
    Public str_Salva As String

    Public str_Accedi As String
    Public str_AccessoAutomatico As String
    Public str_AccessoAutomaticoNotSupp As String
    Public str_NomeSito As String
    Public str_Descrizione As String
    Public str_TBTitle As String
    Public str_NOShowMessage As String

    Public str_ClosingMessage As String
    Public str_ClosingTitle As String

    Public str_OnlyThisSite As String
    Public str_HideAlways As String
    Public str_ThisSession As String
    Public str_AutoFillAlert As String
    Public str_AutoFillAlertTitle As String
    Public str_NoPassInsert As String
    Public str_HideMsgSite As String
    Public str_HideMsgAll As String
    Public str_HideMsgSession As String
    Public str_EmptyPassTitle As String

    ' PopUp scadenza
    Public frm_Trial_title As String
    Public frm_Trial_Thanks As String
    Public frm_Trial_body1 As String
    Public frm_Trial_body2 As String

    Public str_continua As String
    Public str_AttivaOra As String
    Public str_Acquista As String
    Public str_ViewLicenza As String

    ' Frm_Register
    Public frm_Register_title As String
    Public frm_Register_CL As String
    Public frm_Register_emailrif As String
    Public frm_Register_mailNotValid As String
    Public frm_Register_emailNotSend As String
    Public frm_Register_savedataError As String
    Public frm_Register_CLusato As String
    Public frm_Register_CLusato_Title As String
    Public frm_Register_nomoreActivation As String
    Public frm_Register_intro As String
    Public frm_Register_NomeCognomeError As String
    Public frm_register_EmailUsed As String
    Public frm_register_EmailUsed_Title As String
    Public frm_Register_CodeNotFound As String
    Public frm_Register_CodeNotCompatibile As String
    Public frm_Register_AttivazioneInterrotta As String

    'Frm_ProductKey 
    Public frm_ProductKey_Title As String
    Public frm_ProductKey_EmailResend As String
    Public frm_ProductKey_Procedi As String
    Public frm_ProductKey_Insert As String
    Public frm_ProductKey_Intro As String
    Public frm_ProductKey_PakNotFound As String
    Public frm_ProductKey_DataNotFound As String
    Public frm_ProductKey_mailSend As String
    Public frm_ProductKey_ChangeEmail As String
    Public frm_ProductKey_Reset As String

    'frm_Expired
    Public frm_Expired_title As String
    Public frm_Expired_RichiediHelp As String
    Public frm_Expired_message As String

    'Attivazione
    Public frm_Attivazione_SubDescriptionNew As String
    Public frm_Attivazione_NotRememberNew As String
    Public frm_Attivazione_Description3new As String
    Public frm_Agent_Email_SendedNew As String

#End Region
#End Region

    ''' <summary>
    ''' Process entry point. STAThread gives the UI thread the single-threaded apartment that
    ''' Windows Forms and COM components require. Every path, including an exception, ends in
    ''' CloseMnk from the Finally block, which exits with code 0.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        Try
            ' The thread is named only when it has no name yet, because a thread's Name can be set
            ' just once; a second assignment throws.
            If Threading.Thread.CurrentThread.Name Is Nothing Then
                Threading.Thread.CurrentThread.Name = "Main"
            End If

            ' Visual styles are enabled only when the OS supports themes. They must be on before
            ' any control is created, which is why this step comes before the tray icon, the
            ' splash and the forms.
            If OSFeature.Feature.IsPresent(OSFeature.Themes) Then
                Application.EnableVisualStyles()
                Application.DoEvents()
            End If

            ' DLL registration and resource loading run before argument handling, so the
            ' encryption branch also has product strings and icons available.
            DllRegistration()
            LoadVersionResource()

            'verifica crittografia
            Dim args() As String = Environment.GetCommandLineArgs()
            ' A non-empty first argument switches to file-encryption mode instead of the normal
            ' startup of the agent.
            If args.Length > 1 AndAlso args(1) <> "" Then

                Dim filePath As String = args(1)
                ' The arguments after the first are joined back with single spaces so that an
                ' unquoted path containing spaces is rebuilt. For example, the arguments app.exe,
                ' C:\My and Docs\a.txt give C:\My Docs\a.txt. A run of several spaces in the
                ' original path collapses to one.
                For i As Integer = 2 To args.Length - 1
                    filePath &= " " & args(i)
                Next

                ' Creo l'oggetto per la gestione del token
                Try
                    ' Construction throws when the token library cannot be loaded. myToken then
                    ' stays Nothing, and the code after it has to work without a token.
                    myToken = New Belleno.Security.Feitian.TokenEPass1K
                Catch ex As Exception
                    log.Info("DLL Office non presente")
                    myToken = Nothing
                End Try

                ' Configuration and language are loaded here directly rather than through
                ' CaricamentoConfigurazione, so the old-toolbar cleanup and the default-PIN
                ' warning do not run in this mode.
                configMnk = New CConfig(CONFIG_FILE)
                GenericInfo = New CGenericInfo(GENERIC_INFO_XML)
                ' Uses the language stored in configuration, so configMnk has to be created before
                ' this call.
                CLocalizzazione.LoadLanguage(configMnk.CurrentLanguage, False)
                ' Runs the whole encryption flow modally and returns once the dialog closes or the
                ' PIN check does not return PIN_OK.
                CrittografiaFile(filePath)
                ' CloseMnk terminates the process, so after the encryption dialog the normal
                ' startup below is never reached.
                CloseMnk()
            End If

            log.Info(logLine)
            ' Marks the start of each run with the executable path and version, so separate runs
            ' can be told apart in the same log.
            log.Info("Avvio dell'applicazione " & System.Windows.Forms.Application.ExecutablePath & " - Versione: " & APPLICATION_VERSION)

            log.Info("Utente Amministratore: " & UserPermission.CheckUserRights().ToString)
            log.Info("Versione Windows: " & Utility.VersioneWindows())


            ' Each framework check is independent, so one line is logged for every installed
            ' version found; if none is found, nothing is logged.
            If FrameworkVersion.IsInstalled(FrameworkVersion.FrameworkVersions.Fw11) Then
                log.Info("Versione Framework installato: Fw11")
            End If

            If FrameworkVersion.IsInstalled(FrameworkVersion.FrameworkVersions.Fw20) Then
                log.Info("Versione Framework installato: Fw20")
            End If

            If FrameworkVersion.IsInstalled(FrameworkVersion.FrameworkVersions.Fw30) Then
                log.Info("Versione Framework installato: Fw30")
            End If

            If FrameworkVersion.IsInstalled(FrameworkVersion.FrameworkVersions.Fw35) Then
                log.Info("Versione Framework installato: Fw35")
            End If

            log.Info(logLine)

            ' PrevInstance returns True when the mutex is held by another process. This run then
            ' only logs a fatal line and falls through to CloseMnk.
            If Not PrevInstance() Then
                ' Startup continues only if a test file can be written in the program folder;
                ' otherwise the language is loaded just to show the refusal message.
                If CheckNotDiskProtection() = True Then
                    ' ICONA NELLA TASKBAR PER INDICARE LA PRESENZA DELL'APPLICAZIONE
                    mnkIcon = New NotifyIcon
                    ' The icon starts with its "off" image and is passed to CBelleno. CloseMnk
                    ' disposes it at exit.
                    With mnkIcon
                        .Icon = iconOff
                        ' NotifyIcon rejects a tooltip longer than 63 characters with an
                        ' exception, so a longer ProductName resource ends startup through the
                        ' outer catch.
                        .Text = strProductName
                        .Visible = True
                    End With

                    ' Per l'etichetta della casa mostro lo SplashScreen
                    If strLabelCompany.Equals("Velbebex S.r.l.") Then
                        ' If LoadVersionResource failed, strLabelCompany is Nothing and the
                        ' comparison above throws; the outer catch logs this before the process
                        ' exits. TopMost keeps the splash above other windows, and Refresh paints
                        ' it at once because no message loop is running yet. In this module the
                        ' splash is closed only in CloseMnk.
                        frmSplash = New frmSplashScreen()
                        With frmSplash
                            .SetBackgroundBitmap(imgSplash)
                            .TopMost = True
                            .Show()
                            .Refresh()
                        End With
                    End If

                    ' A False result means an exception occurred while loading configuration. The
                    ' main context is then never started, and the process exits through Finally.
                    If CaricamentoConfigurazione() = True Then

                        ' The intro program runs once. After a successful run, RunExeAtStartup
                        ' renames it with a leading underscore, so the existence check below fails
                        ' on later starts.
                        Dim execStartUp As String = "intro.exe"
                        Dim strException As String = ""

                        'Eseguo eventuli exe all'avvio dell'applicazione, prelevandoli dalla cartella INTRO
                        If File.Exists(System.Windows.Forms.Application.StartupPath & "\Intro\" & execStartUp) Then
                            ' Return codes: 0 means it ran and was renamed; -1 means the file was
                            ' missing, which can only happen if it vanished after the check above;
                            ' -2 means starting or waiting threw; -3 means it ran but the rename
                            ' failed, so it will run again at the next start.
                            Select Case RunExeAtStartup(execStartUp, strException)
                                Case 0
                                    log.Debug("Esecuzione EXE completata con successo")
                                Case -1
                                    log.Debug("Non è presente l'eseguibile " & execStartUp & " da lanciare")
                                Case -2
                                    log.Error("Errore nel lancio dell'eseguibile. Eccezione: " & strException)
                                Case -3
                                    log.Error("Errore nel rinominare il file")
                            End Select
                        End If

                        Dim retCertRootCAmsg As String = ""
                        ' The result is only logged, so a failed root certificate load does not
                        ' stop startup. The message returned in retCertRootCAmsg is not used
                        ' afterwards.
                        If Belleno.Security.Certificates.LoadCertRootCA(retCertRootCAmsg) Then
                            log.Info("Certificato RootCA caricato correttamente")
                        Else
                            log.Info("Certificato RootCA NON caricato")
                        End If

                        strApplicationVersion = APPLICATION_VERSION

                        ' Avvio l'applicazione form principale
                        Application.Run(New CBelleno(mnkIcon))
                    End If
                Else
                    ' The texts are loaded only in CaricamentoConfigurazione, not yet reached here.
                    ' "[Belleno]" in the language text is a placeholder, replaced by the product
                    ' name from the resources.
                    CLocalizzazione.LoadLanguage(CLocalizzazione.LetturaLinguaInstallazione(), False)
                    MsgBox(msg_Main_DiskProtected.Replace("[Belleno]", strProductName))
                    log.Fatal("Non è possibile utilizzare Belleno se il disco è protetto da scrittura.")
                End If
            Else
                log.Fatal("Un'altra istanza dell'applicazione è in esecuzione...")
            End If
        Catch ex As Exception
            ' Any exception raised during startup is logged with its stack trace and then
            ' swallowed. The Finally block still terminates the process.
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally
            ' DoEvents lets pending window messages drain before CloseMnk ends the process.
            ' Because CloseMnk calls Environment.Exit, Main never returns normally.
            Application.DoEvents()
            CloseMnk()
        End Try
    End Sub

    ''' <summary>
    ''' Releases the tray icon and the splash, then terminates the process with nExitCode through
    ''' Environment.Exit, so a call never returns to its caller. Disposing the NotifyIcon removes it
    ''' from the notification area at once instead of leaving a stale icon behind until the mouse
    ''' passes over it.
    ''' </summary>
    Public Sub CloseMnk(Optional ByVal nExitCode As Integer = 0)
        If Not mnkIcon Is Nothing Then
            mnkIcon.Dispose()
        End If

        ' The splash is created only for one branding, so it can be Nothing here.
        If Not frmSplash Is Nothing Then
            frmSplash.Close()
            frmSplash.Dispose()
        End If

        ' Gives the shell a chance to process the icon removal and the window close before the
        ' process ends.
        Application.DoEvents()
        Environment.Exit(nExitCode)
    End Sub

    ' ---------------------------------------------------
    ' Caricamento della configurazione ad ogni esecuzione
    ' ---------------------------------------------------
    Private Function CaricamentoConfigurazione() As Boolean
        ' Runs on every normal start. It removes the old toolbar; loads configuration, generic
        ' info and the installation language; creates the token object; and warns if the PIN still
        ' equals DEFAULT_PIN. It returns True unless one of these steps throws.
        ' DisinstallaVecchiaToolbar and the token constructor catch their own exceptions, so they
        ' never cause a False result.
        Try
            DisinstallaVecchiaToolbar()

            log.Debug("-- Inizio configurazione... --")

            ' The language comes from the installation setting, not from configMnk.CurrentLanguage
            ' as in the command-line branch of Main.
            Dim language As String = CLocalizzazione.LetturaLinguaInstallazione()

            configMnk = New CConfig(CONFIG_FILE)
            GenericInfo = New CGenericInfo(GENERIC_INFO_XML)

            CLocalizzazione.LoadLanguage(language, True)

            ' The warning appears when the stored hash equals the MD5 of DEFAULT_PIN and one of
            ' these holds: there is no token, the token will not open, or a login with DEFAULT_PIN
            ' succeeds. Only an open token that rejects the default PIN suppresses the warning.
            ' OrElse short-circuits, so Open runs only when myToken exists and Login runs only
            ' after Open succeeds.
            Try
                myToken = New Belleno.Security.Feitian.TokenEPass1K
            Catch ex As Exception
                log.Info("DLL Office non presente")
                myToken = Nothing
            End Try

            ' Controllo il PIN di Default...
            If configMnk.HashedPin.Equals(Belleno.Cryptography.MD5.HashString(DEFAULT_PIN, False)) AndAlso (myToken Is Nothing OrElse Not myToken.Open() OrElse myToken.Login(DEFAULT_PIN)) Then
                ' Il PIN non è stato cambiato e quindi va rigenerato.
                MsgBox(frm_Agent_msg_Pin_Regenerate, MsgBoxStyle.Exclamation)
            End If

            ' Reached even after the warning is shown, because the warning never blocks startup.
            Return True
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs StartupPath\Intro\strNomeFile, waits for it to exit, then renames it with a leading
    ''' underscore. It returns 0 on success, -1 when the file is absent, -2 with the exception
    ''' message in strException when starting or waiting throws, and -3 when the rename throws. In
    ''' the 0 and -2 cases the function value is assigned rather than returned, so execution reaches
    ''' the rename check, which acts only on 0.
    ''' </summary>
    Private Function RunExeAtStartup(ByVal strNomeFile As String, ByRef strException As String) As Integer
        Dim execFile As String = System.Windows.Forms.Application.StartupPath & "\Intro\" & strNomeFile

        If File.Exists(execFile) Then
            'lancio l'Exe
            Dim app As System.Diagnostics.Process
            Try

                app = New System.Diagnostics.Process
                app.StartInfo.FileName = execFile
                ' With UseShellExecute True, the file is started through the shell, and
                ' CreateNoWindow has no effect.
                app.StartInfo.UseShellExecute = True
                app.StartInfo.CreateNoWindow = True
                app.Start()
                ' Blocks the startup thread until the intro program exits. The tray icon is
                ' already visible, but the main context has not started yet.
                app.WaitForExit()
                RunExeAtStartup = 0

            Catch ex As Exception
                strException = ex.Message
                RunExeAtStartup = -2
            Finally
                app = Nothing
            End Try


            'rinomino il file
            If RunExeAtStartup = 0 Then
                ' The rename target is the same file name with an underscore in front, in the same
                ' folder. If that name already exists, File.Move throws and the result is -3, so
                ' the program will run again at the next start.
                Try
                    File.Move(execFile, System.Windows.Forms.Application.StartupPath & "\Intro\_" & strNomeFile)

                Catch ex As Exception
                    Return -3
                End Try
            End If
        Else
            Return -1
        End If
    End Function

    ' ---------------------------
    ' Funzione di crittografia
    ' ---------------------------
    Private Sub CrittografiaFile(ByVal file As String)
        ' Opens the encryption dialog for the given file only after CheckPin("") returns PIN_OK;
        ' any other result leaves the method without a message. The certificate object is created
        ' before the modal dialog, and on the normal path myCPin is cleared afterwards.
        Try
            myCPin = New CPin
            Dim esito As Integer = myCPin.CheckPin("")
            If esito = CPin.PIN_OK Then
                ' inizializzo certificato e chiave privata (il dispositivo è collegato)
                mnkCertificato = New Belleno.Security.Certificato()

                If Not mnkCertificato Is Nothing Then
                    ' The language is reloaded with an empty name and True just before the dialog
                    ' opens; the caller's earlier load used the configured language and False.
                    CLocalizzazione.LoadLanguage("", True)
                    Dim cryptWin As New frmCryptFile(file)
                    cryptWin.ShowDialog()
                Else
                    MsgBox(frm_NoCertFound_Title)
                End If
            End If

            myCPin = Nothing
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        End Try

    End Sub

    ' ------------------------------------------------------------------------
    ' Check crittografia abilitata. Non crittografo se il disco è protetto
    ' ------------------------------------------------------------------------
    Private Function CheckNotDiskProtection() As Boolean
        ' Tests write access by appending TEST to prova.txt in the program folder and then
        ' deleting the file. It returns False only for an IOException, which a write-protected
        ' medium raises. Any other exception, such as UnauthorizedAccessException for denied
        ' access, returns True and lets startup go on.
        Try
            Dim percorsoFile As String = System.Windows.Forms.Application.StartupPath & "\prova.txt"
            ' Append mode extends an existing prova.txt instead of replacing it, but the Delete
            ' below removes the file either way.
            Dim strWriting As New StreamWriter(percorsoFile, True)
            strWriting.Write("TEST")
            strWriting.Close()
            strWriting = Nothing
            File.Delete(percorsoFile)
            Return True
        Catch ioEx As IOException
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function


    ' ------------------------------------------------------------------------
    ' Disinstalla eventuale vecchio Software Velbebex IT
    ' ------------------------------------------------------------------------
    Private Sub DisinstallaVecchiaToolbar()
        ' Looks for registry traces of an older toolbar under the current user. When its DBPath
        ' value is non-empty and uninstall.bat is found, it runs the script hidden, waits for it,
        ' kills the oldest iexplore process and deletes the toolbar's Explorer Bars key. Any
        ' failure is logged, and startup continues.
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = _
                    Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Softomate\velbebexit", True)

            ' A missing key means the old toolbar is not present, so nothing is done; the key is
            ' opened writable but only read before it is closed.
            If Not regKey Is Nothing Then

                Dim pathDB As String = CType(regKey.GetValue("DBPath"), String)
                regKey.Close()

                ' uninstall.bat is a relative path, so the existence check resolves it against the
                ' current working directory, not the executable folder.
                If Not pathDB.Equals("") AndAlso File.Exists("uninstall.bat") Then

                    ' Disinstalla la vecchia versione di Velbebex IT
                    Dim startInfo As New Diagnostics.ProcessStartInfo()

                    ' UseShellExecute False together with CreateNoWindow True runs the batch file
                    ' without a console window.
                    With startInfo
                        .FileName = "uninstall.bat"
                        .CreateNoWindow = True
                        .UseShellExecute = False
                    End With

                    Dim uninstallProcess As Diagnostics.Process = Diagnostics.Process.Start(startInfo)
                    ' Waiting ensures the uninstaller has finished before a browser process is
                    ' killed and the registry key is deleted.
                    uninstallProcess.WaitForExit()

                    ' Rilascio le risorse
                    startInfo = Nothing
                    uninstallProcess.Dispose()
                    uninstallProcess = Nothing

                    ' Chiudo le istanze di IE per le eventuali condizioni di sporco
                    ' Chiudo la più vecchia mentre tutte le istanze nuove vengono chiuse automaticamente
                    Dim ieInstances As Diagnostics.Process() = Diagnostics.Process.GetProcessesByName("iexplore")
                    If ieInstances.Length > 0 Then
                        Dim pos As Integer = 0

                        ' Linear scan for the earliest StartTime. For example, with start times of
                        ' 5, 2 and 8 seconds, pos moves to 1 and that process is the one killed.
                        ' Only one process is killed here.
                        For i As Integer = 1 To ieInstances.Length - 1
                            If ieInstances(i).StartTime < ieInstances(pos).StartTime Then
                                pos = i
                            End If
                        Next

                        ieInstances(pos).Kill()
                    End If

                    ' DeleteSubKey throws when the key does not exist or still has subkeys; the
                    ' outer catch then logs the exception.
                    ieInstances = Nothing

                    ' Rimuove related key List
                    Microsoft.Win32.Registry.CurrentUser.DeleteSubKey("SOFTWARE\Microsoft\Internet Explorer\Explorer Bars\{39621572-D43E-4916-A936-762ACA6EAA46}")
                End If
            End If
        Catch ex As Exception
            log.Error("#3a# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Tries to register ePasSMdFull.dll from the system directory on every start. The outcome is
    ''' only logged and never stops startup.
    ''' </summary>
    Private Sub DllRegistration()
        Try
            Dim sysDir As String = Environment.SystemDirectory

            Dim nameDLL As String = "ePasSMdFull.dll"
            log.Debug("Esito registrazione dll " & nameDLL & ": " & RegistrazioneDLL(nameDLL, sysDir).ToString())

        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Launches regsvr32 for strNomeDLL when the file exists under strPath. Only the bare file name
    ''' is passed to regsvr32. The method returns without waiting, so True reflects that the process
    ''' was launched, not regsvr32's exit code. A missing file gives False without any log line.
    ''' </summary>
    Public Function RegistrazioneDLL(ByVal strNomeDLL As String, ByVal strPath As String) As Boolean
        Dim retStatus As Boolean = False
        If File.Exists(strPath & "\" & strNomeDLL) Then
            Dim RegSvr As System.Diagnostics.ProcessStartInfo
            Try
                RegSvr = New System.Diagnostics.ProcessStartInfo

                With RegSvr
                    .FileName = "regsvr32"
                    ' /s suppresses regsvr32's message boxes, so registration runs without user
                    ' interaction.
                    .Arguments = "/s " & strNomeDLL
                    .CreateNoWindow = True
                End With

                ' Process.Start returns Nothing when no new process was created, which leaves the
                ' result False.
                If Not System.Diagnostics.Process.Start(RegSvr) Is Nothing Then
                    retStatus = True
                End If

            Catch ex As Exception
                log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Finally
                RegSvr = Nothing
            End Try
        End If
        Return retStatus
    End Function

    ' Function to detect previous instance of Belleno
    Private Function PrevInstance() As Boolean
        ' Tries to take the named mutex without waiting. If another process owns it, WaitOne(0)
        ' returns False, the handle is closed and True is returned. Otherwise this process now
        ' owns the mutex through objMutex until it exits. The name has no Global prefix, so it is
        ' scoped to the current logon session.
        Try
            objMutex = New System.Threading.Mutex(False, "SINGLE_INSTANCE_APP_MUTEX")
            If objMutex.WaitOne(0, False) = False Then
                objMutex.Close()
                objMutex = Nothing
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            log.Error("#6# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Reads the branding images, icons and strings from Belleno.Customize in the executable
    ''' folder. Returns 0 on success and -1 on any exception.
    ''' </summary>
    Private Function LoadVersionResource() As Integer
        Try
            ' The resource manager reads a .resources file from the executable folder. A resource
            ' key that is not found yields Nothing instead of an exception.
            Dim rsxFile As String = System.Windows.Forms.Application.StartupPath & "\Belleno.Customize"

            ' Resources load
            Dim resSet As ResourceManager = ResourceManager.CreateFileBasedResourceManager(rsxFile, System.Windows.Forms.Application.StartupPath, Nothing)

            ' Image lines simply leave the field Nothing when a key is missing. The icon lines
            ' instead call GetHicon late-bound on the returned object, so a missing icon key
            ' throws and sends control to the catch, which leaves every later field unset.
            imgBarraEasy = CType(resSet.GetObject("BarraEasy"), Image)
            imgBarraMedium = CType(resSet.GetObject("BarraMedium"), Image)
            imgBarraNoPin = CType(resSet.GetObject("BarraNoPin"), Image)
            imgBarraStrong = CType(resSet.GetObject("BarraStrong"), Image)
            imgClose = CType(resSet.GetObject("Close"), Image)
            imgError = CType(resSet.GetObject("Error"), Image)
            ' Each icon is built by taking a native icon handle from the bitmap and wrapping it
            ' with Icon.FromHandle. IconaDefault is converted twice, so icoForm and iconDefault
            ' are separate Icon objects over separate handles.
            icoForm = Icon.FromHandle(resSet.GetObject("IconaDefault").GetHicon())
            imgForm = CType(resSet.GetObject("IconaDefault"), Image)
            imgInfo = CType(resSet.GetObject("Info"), Image)
            imgLogoAbout = CType(resSet.GetObject("LogoAbout"), Image)
            imgLogoTrial = CType(resSet.GetObject("LogoTrial"), Image)

            iconDefault = Icon.FromHandle(resSet.GetObject("IconaDefault").GetHicon())
            iconOff = Icon.FromHandle(resSet.GetObject("IconOff").GetHicon())
            iconPlay = Icon.FromHandle(resSet.GetObject("IconPlay").GetHicon())
            iconRec = Icon.FromHandle(resSet.GetObject("IconRec").GetHicon())

            imgToolbarLittle = CType(resSet.GetObject("ImgToolbarLittle"), Image)
            imgSplash = CType(resSet.GetObject("ImgSplash"), Image)
            imgWarning = CType(resSet.GetObject("Warning"), Image)

            imgSalva = Icon.FromHandle(resSet.GetObject("imgSalva").GetHicon())

            imgBGSmartPanel = CType(resSet.GetObject("imgBGSmartPanel"), Image)
            imgHideSmartPanel = Icon.FromHandle(resSet.GetObject("imgHideSmartPanel").GetHicon())

            imgAlririo = CType(resSet.GetObject("iconaAlririo"), Image)

            ' Product texts come from GetString. A missing key yields Nothing, which shows up only
            ' later, for example when Main compares strLabelCompany or sets the tray tooltip.
            strProductName = resSet.GetString("ProductName")
            strLabelCompany = resSet.GetString("LabelCompany")
            strDefaultBuyUrl = resSet.GetString("DefaultBuyUrl")
            strDefaultEmailSupport = resSet.GetString("DefaultEmailSupport")
            strEmailTrial = resSet.GetString("EmailTrial")
            strPerfmonUrl = resSet.GetString("PerfmonUrl")
            strInitTokenUrl = resSet.GetString("InitTokenUrl")
            strAssistenzaUrl = resSet.GetString("AssistenzaUrl")
            ' The IDPartner resource is converted with CInt, so a non-numeric value throws here
            ' and skips prefissoLogin.
            idPartner = CInt(resSet.GetObject("IDPartner"))
            prefissoLogin = resSet.GetString("prefissoLogin")

            ' Main ignores this return value. A failure here shows up only through fields left as
            ' Nothing.
            Return 0

        Catch ex As Exception
            log.Error("#7# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            ' Customize file non caricato => Impossibilita' a continuare l'applicazione
            Return -1
        End Try
    End Function

End Module
