''' <summary>
''' Le novità della versione, lette all'avvio da Manuals\NewFeats_&lt;codice&gt;.txt
''' (StartUp.DisplayInfo): titolo, testo e chiusura. Con la casella "non visualizzare più"
''' spuntata OK chiude con Yes e il file diventa OldFeats, altrimenti con No e le novità
''' tornano al prossimo avvio.
''' </summary>
Public Class frmNewFeatures

    ''' <summary>
    ''' mostraCheck mostra la casella "non visualizzare più"; senza casella OK chiude con No.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal body As String, ByVal footer As String, ByVal mostraCheck As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Icon = main.icoForm
        lblTitle.Text = title
        txtBody.Text = body
        lblFooter.Text = footer
        chkVisualizza.Visible = mostraCheck
    End Sub

    Private Sub frmNewFeatures_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Localize()
    End Sub

    Private Sub Localize()
        Me.Text = main.frm_NewFeatures_Title
        chkVisualizza.Text = main.frm_NewFeatures_chkVisualizza
        btnOk.Text = main.frm_about_btn_Ok
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If chkVisualizza.Checked Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.No
        End If
        Me.Close()
    End Sub

End Class
