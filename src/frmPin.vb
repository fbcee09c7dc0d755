''' <summary>
''' Chiede il PIN. Il titolo è quello dell'operazione che lo chiede, o il nome del prodotto.
''' </summary>
Public Class frmPin

    Public Sub New(ByVal title As String)
        InitializeComponent()
        If title = "" Then Me.Text = strProductName Else Me.Text = title
    End Sub

    Public ReadOnly Property PIN() As String
        Get
            Return txtPin.Text
        End Get
    End Property

    Private Sub frmPin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        lblPin.Text = frm_PIN_lbl_Insert_Pin
        btnOk.Text = frm_PIN_btn_Insert_Pin_OK
        btnAnnulla.Text = frm_PIN_btn_Insert_Pin_Annulla
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

End Class

''' <summary>
''' Mostra frmPin sul thread che la avvia (CPin.CheckPin) e ne conserva l'esito e il PIN.
''' </summary>
Public Class ThreadCheckPin
    Public title As String
    Public res As DialogResult
    Public PIN As String

    Public Sub ShowForm()
        Using frm As New frmPin(title)
            res = frm.ShowDialog()
            PIN = frm.PIN
        End Using
    End Sub
End Class
