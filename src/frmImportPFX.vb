' Dialog that lets the user pick a PFX or P12 file and hands its path back to the caller. The path
' arrives only through the file picker and is shown read-only. Import stays disabled until a pick
' succeeds. Import stores the path and closes with DialogResult.OK, and the caller then reads
' NomePFX. The form never opens or checks the file itself.
Option Strict On
Option Explicit On
Imports log4net.LogManager
Imports log4net
Public Class frmImportPFX

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Attributi"

    Private ReadOnly log As ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_file As String 'nome file PFX

#End Region

#Region "Proprietà"

    ''' <summary>
    ''' Stays Nothing unless Import was clicked, so callers should read it only after ShowDialog
    ''' returns OK.
    ''' </summary>
    Public ReadOnly Property NomePFX() As String
        Get
            Return m_file
        End Get
    End Property

#End Region

#Region "Eventi"

    Private Sub frmImportPFX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = main.icoForm
        Localize()

        InitObj()
    End Sub

    Private Sub btnChoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChoice.Click
        Try
            Dim op As New OpenFileDialog
            op.Multiselect = False
            op.ShowHelp = False
            ' Three filter entries; the first, pfx, is selected by default.
            op.Filter = "pfx files (*.pfx)|*.pfx|p12 files (*.p12)|*.p12|All files (*.*)|*.*"
            op.InitialDirectory = System.Windows.Forms.Application.StartupPath

            ' The form is hidden while the picker is open and shown again whatever the result. On
            ' cancel, the text box and the Import state keep their previous values.
            Me.Visible = False
            Dim dr As DialogResult = op.ShowDialog()
            Me.Visible = True

            If dr = DialogResult.OK Then
                txtFile.Text = op.FileName
                btnImport.Enabled = True
                btnImport.Focus()
            End If

        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " + ex.ToString() + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            Exit Sub
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            m_file = txtFile.Text
            ' Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " + ex.ToString() + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Metodi"

    Private Sub Localize()
        Me.Text = main.frm_Agent_mnu_ImportPFX
        lblDescription.Text = main.frm_ImportPFX_Description
        btnImport.Text = main.frm_ImportPFX_btnImporta
        btnChoice.Text = main.frm_ImportPFX_btnChoice
    End Sub


    ''' <summary>
    ''' With the text box read-only and Import disabled here, btnImport_Click can only run after a
    ''' successful pick in btnChoice_Click.
    ''' </summary>
    Private Sub InitObj()
        txtFile.Text = ""
        btnImport.Enabled = False
        txtFile.ReadOnly = True

        btnChoice.Focus()
    End Sub

#End Region

End Class
