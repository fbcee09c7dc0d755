Imports System.ComponentModel

Public Class frmMessageBox
    Dim m_point As Point

    Public Sub New(ByVal ptn As Point)
        MyBase.New()

        m_point = ptn
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub

    Private Sub frmMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblTesto.Text = frm_belleno_info_forzatura.Replace("[Belleno]", strProductName)
        BtnOk.Text = frm_about_btn_Ok
        Dim location As New Point
        ' Shifts the form left by 436 so it lies left of the given point; the client area is 438
        ' wide. Works because StartPosition is Manual.
        location.X = m_point.X - 436
        location.Y = m_point.Y
        Me.Location = location
    End Sub
End Class
