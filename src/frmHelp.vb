' Support dialog with four launch buttons: a support web page, the Device Manager console, the
' certificate manager console and the application log in Notepad. Construction sets the icon and
' logo from the shared main module and may disable the device entry. Load then sets the captions
' and the themed button images. Each console or log launcher clears TopMost, starts an external
' process and disposes its Process object in Finally. Launch errors go to the log and are never
' shown to the user.
Option Strict On
Option Explicit On
Imports log4net
Public Class frmHelp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InizializzaComponenti()
    End Sub

#Region " Attributi "

    ' Logger di sistema
    Private ReadOnly log As ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Runs from the constructor after InitializeComponent, so the designer controls already exist;
    ''' every value here is read from main, which must be set up before the form is created.
    ''' </summary>
    Private Sub InizializzaComponenti()
        Me.Icon = main.icoForm

        Me.SuspendLayout()

        Me.Icon = main.icoForm

        PictureBox1.Image = main.imgLogoAbout

        ' The Device Manager button and label stay enabled only for the OFFICE certificate
        ' version; any other version disables both, so cmdApriDEV_Click cannot be raised.
        If Not main.mnkCertificato.VersioneBelleno.Equals(Security.Certificato.VERSIONE_BELLENO.OFFICE) Then
            cmdApriDEV.Enabled = False
            LblGestPeriferiche.Enabled = False
        End If

        Me.ResumeLayout(False)
    End Sub
#End Region

    Private Sub frmHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Localize()
        ' Every icon is requested at 48 px in the configured style.
        LoadImageStyle(48, main.configMnk.IconStyle)
    End Sub

#Region "Load style icon"

    Private Sub Localize()
        'resources
        Me.Text = main.frm_Agent_mnu_Support

        LblAssistenza.Text = main.frm_Help_Assistenza
        LblGestPeriferiche.Text = main.frm_Help_Device_Manager
        LblCertificati.Text = main.frm_Help_Digital_Certificate
        LblLofFile.Text = main.frm_Help_Log
    End Sub

    ''' <summary>
    ''' Resource keys are built as prefix, size and theme; with px 48 the certificate key is
    ''' "certificate_48_" followed by the theme string.
    ''' </summary>
    Private Sub LoadImageStyle(ByVal px As Short, ByVal theme As String)
        Me.CmdApriAssistenza.Image = CType(CImage.GetResource("anonymus_help_" & px & "_" & theme), Image)
        Me.cmdApriCERT.Image = CType(CImage.GetResource("certificate_" & px & "_" & theme), Image)
        Me.cmdApriDEV.Image = CType(CImage.GetResource("pen_drive_config_" & px & "_" & theme), Image)
        Dim imgLog As Image = CType(CImage.GetResource("notepad_" & px & "_" & theme), Image)
        ' Only the log button checks the lookup. If there is no themed notepad icon, it stays
        ' without an image.
        If imgLog IsNot Nothing Then cmdApriLOG.Image = CType(CImage.GetResource("notepad_" & px & "_" & theme), Image)
    End Sub

#End Region

    Private Sub cmdApriLOG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApriLOG.Click
        ApriLOG()
    End Sub

    Private Sub ApriLOG()
        Dim p As Process
        Dim psi As ProcessStartInfo
        Try
            ' The log is expected next to the executable; when it is missing, the only trace is a
            ' log entry and the user sees nothing.
            Dim logFileName As String = System.Windows.Forms.Application.StartupPath & "\Belleno.log"
            If System.IO.File.Exists(logFileName) Then

                ' TopMost is cleared so the launched window can come in front of this form;
                ' nothing sets it back afterwards.
                Me.TopMost = False
                p = New Process
                psi = New ProcessStartInfo
                psi.FileName = "notepad"
                psi.Arguments = logFileName
                psi.WindowStyle = ProcessWindowStyle.Normal
                p.StartInfo = psi
                ' The process is not waited for. Disposing the Process object in Finally releases
                ' only this handle, and Notepad keeps running.
                p.Start()

            Else
                log.Error("Il file di log NON ESISTE!")
                Exit Sub
            End If

        Catch e2 As System.ComponentModel.Win32Exception
            ' Win32Exception, raised when the program cannot be started, gets its own tag so it
            ' can be told apart from other failures.
            log.Error("#261# Catturata eccezione: " + e2.ToString() + vbCrLf + "Sorgente eccezione: " + e2.StackTrace)
        Catch ex As Exception
            log.Error("#261a# Catturata eccezione: " + ex.ToString() + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        Finally
            If Not p Is Nothing Then p.Dispose()
            p = Nothing
            psi = Nothing
        End Try
    End Sub

    Private Sub cmdApriDEV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApriDEV.Click
        ApriDEV()
    End Sub
    Private Sub ApriDEV()
        Dim p As Process
        Dim psi As ProcessStartInfo

        Try
            Me.TopMost = False

            ' The console file is taken from the system directory and passed as the argument to
            ' mmc.
            Dim consoleFileName As String = System.Environment.SystemDirectory & "\devmgmt.msc"

            p = New Process
            psi = New ProcessStartInfo
            psi.FileName = "mmc"
            psi.Arguments = consoleFileName
            psi.WindowStyle = ProcessWindowStyle.Normal
            p.StartInfo = psi
            p.Start()


        Catch e2 As System.ComponentModel.Win32Exception
            log.Error("#262# Catturata eccezione: " + e2.ToString() + vbCrLf + "Sorgente eccezione: " + e2.StackTrace)
        Catch ex As Exception
            log.Error("#262a# Catturata eccezione: " + ex.ToString() + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        Finally
            If Not p Is Nothing Then p.Dispose()
            p = Nothing
            psi = Nothing
        End Try
    End Sub

    Private Sub cmdApriCERT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApriCERT.Click
        ApriCERT()
    End Sub

    Private Sub ApriCERT()
        Dim p As Process
        Dim psi As ProcessStartInfo

        Try
            Me.TopMost = False

            ' Same flow as ApriDEV; only the console file and the log tags differ.
            Dim consoleFileName As String = System.Environment.SystemDirectory & "\certmgr.msc"

            p = New Process
            psi = New ProcessStartInfo
            psi.FileName = "mmc"
            psi.Arguments = consoleFileName
            psi.WindowStyle = ProcessWindowStyle.Normal
            p.StartInfo = psi
            p.Start()

        Catch e2 As System.ComponentModel.Win32Exception
            log.Error("#263# Catturata eccezione: " + e2.ToString() + vbCrLf + "Sorgente eccezione: " + e2.StackTrace)
        Catch ex As Exception
            log.Error("#263a# Catturata eccezione: " + ex.ToString() + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        Finally
            If Not p Is Nothing Then p.Dispose()
            p = Nothing
            psi = Nothing
        End Try
    End Sub

    Private Sub CmdApriAssistenza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdApriAssistenza.Click
        Dim url As String
        ' The support address is the base URL plus the language code. Products other than
        ' Belleno also add "/help/".
        Dim strLanguage As String = CLocalizzazione.RecuperaCodiceLingua(main.configMnk.CurrentLanguage)
        If main.strProductName.Equals("Belleno") Then
            url = main.strAssistenzaUrl + strLanguage
        Else
            url = main.strAssistenzaUrl + strLanguage + "/help/"
        End If

        ' Unlike the other buttons, this handler has no Try block, and it closes the dialog as
        ' soon as ApriBrowser returns.
        IE.IEUtility.ApriBrowser(url)

        Me.Close()
    End Sub
End Class
