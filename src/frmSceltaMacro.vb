''' <summary>
''' La scelta tra più login registrati per la stessa finestra. ListaNomiMacro sono i nomi mostrati
''' e ListaIndiciMacro, nello stesso ordine, i loro indici nei processi controllati: con OK
''' IndexMacro è l'indice di quello scelto; Annulla chiude con Abort.
''' </summary>
Public Class frmSceltaMacro
    Public ListaIndiciMacro As ArrayList
    Public ListaNomiMacro As ArrayList
    Public IndexMacro As Integer = -1

    Private Sub frmSceltaMacro_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frmSceltaMacro_TitoloFinestra
        lblText1.Text = frmSceltaMacro_text1
        lblText2.Text = frmSceltaMacro_text2
        btnOk.Text = str_Accedi
        btnAnnulla.Text = str_Cancella
        lstMacro.Items.AddRange(ListaNomiMacro.ToArray())
        If lstMacro.Items.Count > 0 Then lstMacro.SelectedIndex = 0
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click, lstMacro.DoubleClick
        If lstMacro.SelectedIndex < 0 Then Return
        IndexMacro = CInt(ListaIndiciMacro(lstMacro.SelectedIndex))
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub
End Class
