' Shows a backup error message in a dialog. When the text equals the localized message
' frm_backup_msg_err_70, it also shows an info label and a link that opens a fixed test page in
' the browser. The form must be built with the string constructor, because Localize calls Equals
' on m_errorText, and without a value there Load would throw.
Imports log4net

Partial Public Class frmErrorBackup
    Private ReadOnly log As ILog = LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Const DEFAULT_TEST_BACKUP_URL As String = "https://www.backup-service.example/webservice/testbackup.htm"

    Dim m_errorText As String

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

    Public Sub New(ByVal strErrorText As String)
        Me.New()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
        lblErrorText.Text = strErrorText
        m_errorText = strErrorText
    End Sub

    Private Sub frmErrorBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = main.icoForm

        Localize()
    End Sub

    Private Sub Localize()
        Text = main.frm_ErrorBackup_Title
        lblErrorTitle.Text = main.frm_ErrorBack_TitleError
        lblErrorText.Text = lblErrorText.Text
        lblInfo.Text = main.frm_ErrorBackup_InfoText

        ' The match is exact and case-sensitive against the localized string. Any other text hides
        ' both the link and the info label.
        If m_errorText.Equals(main.frm_backup_msg_err_70) Then
            lnkHTTPS.Visible = True
            lnkHTTPS.Text = main.frm_ErrorBackup_LinkHTTPS
            lblInfo.Visible = True
        Else
            lnkHTTPS.Visible = False
            lblInfo.Visible = False
        End If
    End Sub

    Private Sub lnkHTTPS_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHTTPS.LinkClicked
        Try
            ' A failure to open the browser is only logged. The form is disposed either way after
            ' the link is clicked.
            Belleno.IE.IEUtility.ApriBrowser(DEFAULT_TEST_BACKUP_URL)

        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & ControlChars.CrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Me.Dispose()
    End Sub
End Class
