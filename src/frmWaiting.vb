''' <summary>
''' Waiting dialog that counts elapsed seconds on a one-second timer and closes itself with
''' DialogResult Abort when the limit is reached, which is how a caller detects the timeout.
''' </summary>
Public Class frmWaiting
    Inherits System.Windows.Forms.Form
    Const MAX_TIME As Integer = 60 * 10 'in sec
    Private m_sec As Integer
    Private m_description As String
    Private m_maxTime As Integer


    Public Sub New(ByVal description As String, Optional ByVal maxTime As Integer = -1)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_description = description
        ' -1 means no limit was passed and selects MAX_TIME, 600 seconds. Any other value,
        ' including 0, is used as given.
        If maxTime = (-1) Then
            m_maxTime = MAX_TIME
        Else
            m_maxTime = maxTime
        End If

        m_sec = 1
        timerSec.Interval = 1000
        timerSec.Enabled = True

    End Sub


    Private Sub frmWaiting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm

        Localize()

    End Sub

    Private Sub Localize()
        Me.Text = frm_about_lbl_Title.Replace("[Belleno]", strProductName) & strApplicationVersion
        Me.lblDescription.Text = m_description
        lblTime.Text = frm_Waiting_Time & " " & m_sec & " sec."
    End Sub

    Private Sub timerSec_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerSec.Tick
        ' The count starts at 1, so with maxTime 3 the first two ticks show 2 and 3 and the third
        ' tick aborts.
        If m_sec < m_maxTime Then
            m_sec += 1

            lblTime.Text = frm_Waiting_Time & " " & m_sec & " sec."
            Me.Refresh()
        Else
            timerSec.Enabled = False
            Me.DialogResult = DialogResult.Abort
            Me.Close()
        End If
    End Sub

End Class
