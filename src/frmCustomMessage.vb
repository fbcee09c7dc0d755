Option Strict On
Option Explicit On 
Option Compare Binary

Partial Public Class frmCustomMessage

#Region "Funzioni e subroutine proprie della classe"
    ''' <summary>
    ''' OK is the only button and the form has no control box, so status False leaves no button to
    ''' close it.
    ''' </summary>
    Public Sub New(ByVal msg As String, ByVal status As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.lblDescription.Text = msg
        Me.btnOk.Enabled = status
    End Sub

    Private Sub frmCustomMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = main.icoForm
        Me.Text = main.strProductName
        Me.btnOk.Text = "OK"
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Set before Dispose so a ShowDialog caller receives OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Dispose()
    End Sub
#End Region

End Class
