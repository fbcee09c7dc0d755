''' <summary>
''' Shows a yes/no confirmation dialog with the message passed to the constructor, sizes the label
''' and window from that message's length, and reports the user's choice as DialogResult Yes or No
''' before closing.
''' </summary>
Public Class frmSure
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal txt As String)
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'MODIFICHE

        lblText.Text = txt
        ' Long messages use smaller factors per character: a 120-character text gives a label 300
        ' wide and a form 312 wide, while a 40-character text gives 160 and 180.
        If lblText.Text.Length > 100 Then
            lblText.Width = CInt(lblText.Text.Length * 2.5)
            Me.Width = CInt(lblText.Text.Length * 2.6)
        Else
            lblText.Width = lblText.Text.Length * 4
            Me.Width = CInt(lblText.Text.Length * 4.5)

        End If

        Utility.ForceForegroundWindow(Me.Handle)


        'FINE MODIFICHE
    End Sub




    Private Sub frmSure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm

        Localize()
    End Sub

    Private Sub Localize()
        Me.Text = frm_Sure_Title
        btnSi.Text = frm_Sure_btnSi
        btnNo.Text = frm_Sure_btnNo
    End Sub


    Private Sub btnSi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSi.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

End Class
