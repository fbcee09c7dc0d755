Imports System.IO
Imports System.Web.Services.Protocols
Imports System.Threading
Imports System.Data.OleDb
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports Microsoft.Win32

Partial Public Class CBelleno
	Inherits Form

	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' If read as milliseconds, 600000 is 10 minutes, and the warning at 180000 is 3 minutes, so
	''' the warning comes before the abort.
	''' </summary>
	Private Const DEFAULT_REC_ABORT_TIMEOUT As Integer = 600000
	Private Const DEFAULT_REC_WARNING_TIMEOUT As Integer = 180000
	Private Const DEFAULT_PINDEFAULT As Boolean = True
	''' <summary>
	''' If read as milliseconds, as Windows Forms timers take intervals, 43200000 is 12 hours
	''' between update checks.
	''' </summary>
	Private Const DEFAULT_CHECK_FOR_UPDATE As Integer = 43200000
	Private Const TABLE_NAME As String = "Process"
	Private Const HK_START_RECORD As String = "START_RECORD"
	Private Const HK_STOP_RECORD As String = "STOP_RECORD"
	Private Const HK_START_PLAY As String = "START_PLAY"
	Private Const HK_STOP_PLAY As String = "STOP_PLAY"
	''' <summary>
	''' Its value differs from HK_STOP_RECORD so the two hot keys keep distinct names.
	''' </summary>
	Private Const HK_BREAK_RECORD As String = "STOP_RECORD2"
	Private Const HK_HALT As String = "HALT"
	''' <summary>
	''' 786 is 0x0312, the Win32 WM_HOTKEY message a window receives when one of its registered hot
	''' keys is pressed.
	''' </summary>
	Private Const WM_HOTKEY As Integer = 786
	Private Const FILE_XML_MACRO As String = "macro.dat"

	''' <summary>
	''' The logger is named after the declaring type, so log4net settings for CBelleno control
	''' this output.
	''' </summary>
	Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

	Dim WithEvents m_mnkIcon As NotifyIcon
	Dim WithEvents m_mnkContextMenu As ContextMenu

	Private m_mnuItemLine00 As MenuItem

	'Inserimento del 15/01
	Dim WithEvents m_mnuRec As MenuItem
	Dim WithEvents m_mnuForceLogin As MenuItem

	Private m_mnuItemLine01 As MenuItem
	Private m_mnuUtility As MenuItem
	Public WithEvents m_mnuInstallToolbar As MenuItem
	Private m_mnuItemLine013 As MenuItem
	
	Private WithEvents m_mnuBackup As MenuItem
	Private WithEvents m_mnuRestore As MenuItem
	Private m_mnuItemLine011 As MenuItem
	
	Private WithEvents m_mnuCryptFile As MenuItem
	Private m_mnuItemLine012 As MenuItem
	
	Private WithEvents m_mnuImportPFX As MenuItem
	Private m_mnuItemLine02 As MenuItem
	Private m_mnuGina As MenuItem
	Private WithEvents m_mnuWLStatus As MenuItem
	Private WithEvents m_mnuWLManagement As MenuItem
	Private m_mnuItemLine03 As MenuItem
	
	Private m_mnuConfigure As MenuItem
	Private WithEvents m_mnuChangePin As MenuItem
	Private WithEvents m_mnuSetup As MenuItem
	Private m_mnuItemLine04 As MenuItem
	
	Private m_mnuHelp As MenuItem
	Private WithEvents m_mnuDisplayNews As MenuItem
	Private WithEvents m_mnuDisplayIntro As MenuItem
	Private WithEvents m_mnuManual As MenuItem
	Private WithEvents m_mnuSupport As MenuItem
	Private WithEvents m_mnuInfo As MenuItem
	Private WithEvents m_mnuGuida As MenuItem
	Private m_mnuItemLine051 As MenuItem
	Private WithEvents m_mnuDisable As MenuItem
	Private m_mnuItemLine06 As MenuItem
	Private WithEvents m_mnuClose As MenuItem

	Private WithEvents m_timerActiveMonitor As System.Windows.Forms.Timer
	Private WithEvents m_timerCheckProc As System.Windows.Forms.Timer
	' Agosto 2006: Gestione forzatura app
	Private WithEvents m_timerForzatura As System.Windows.Forms.Timer
	' Settembre 2006: Gestione Live Update
	Private WithEvents m_timerLiveUpdate As System.Windows.Forms.Timer
	' Novembre 2006: Gestione di Alert durante la registrazione dei plugin
	Private WithEvents m_timerRecAbort As System.Windows.Forms.Timer
	Private WithEvents m_timerRecWarning As System.Windows.Forms.Timer

	' Febbraio 2007: Gestione di icone non standard
	Private WithEvents m_timerFlash As System.Windows.Forms.Timer

	Private m_thHeartBeat As Thread
	Private m_thCertImport As Thread

	Private m_macroPath As String
	Private m_mnkProcesses As ActiveProcess()

	Private WithEvents RecPlay1 As RecPlay

	Private m_hotKeys As HotKeyCollection

	Private m_mnkState As Boolean
	Private m_timerState As Boolean

	' Novembre 2006: Aggiunto per gestire una finestra di alert durante la REG di una plugin
	Private m_showingDB As Boolean

	' Febbraio 2007: Variabile per gestire lo stato della gina
	Private m_statoWindowsLogin As STATO_WINDOWS_LOGIN

	' Puntatore alla classe Hook
	Private WithEvents m_Hook As HookMessagesHelper

	' Variabile per la gestione della forzatura
	Private m_forzatura As TIPO_FORZATURA

	' Agosto 2007: gestione del redirect verso una pagina web
	Private m_displayIntro As Boolean
	Private m_displayGuida As Boolean
	Private m_displayNews As Boolean

	' Novembre 2008: Boolean per la gestione della rimozione del token/tessera
	Private m_bRightToken As Boolean
	Private m_bAnotherTokenYet As Boolean
	' Aprile 2009: Boolean per la gestione della presenza del token/tessera
	Private m_bAlreadyAbsent As Boolean = False
	Private m_bAlreadyWrong As Boolean = False

	' Istanza per salvataggio Macro corrente
	Private m_MyBellenoFrm As frmBelleno

	' Flag che indica il termine della riproduzione del file macro
	Private m_playIsEnded As Boolean

	' Variabile per la gestione della presenza della tessera
	Private m_tokenIsPresent As Boolean

	' Aprile 2008: variabili per il thread di invio logs al webservice
	Private m_bSendingLog As Boolean

	' Variabili utilizzate per l'aggiornamento da Webservice
	' Settembre 2009: Boolean gestione del check degli uppadate
	Private m_bCheckingUpdate As Boolean

	Public Event HotKeyPressed As HotKeyPressedEventHandler
	' Settembre 2006
	Private m_manifestDownloaded As Integer = 0
	' Settembre 2006
	Private WithEvents m_processLiveUpdate As Process

	''' <summary>
	''' Shared, so one value applies to every instance of this form at once.
	''' </summary>
	Public Shared bCanHideController As Boolean = True

	Public Sub New(ByVal icon As NotifyIcon)
		MyBase.New()
		InitializeComponent()
		' The icon is stored before InizializzaComponenti runs, so that method sees the caller's
		' icon rather than Nothing.
		m_mnkIcon = icon
		InizializzaComponenti()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Managed members are released only on an explicit Dispose; when called from the finalizer
		' they may already be collected.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
		Me.Text = "CBelleno"
	End Sub

End Class
