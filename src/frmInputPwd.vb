' Placeholder until its stage writes it.
Public Class frmInputPwd
    Inherits System.Windows.Forms.Form
    Public Password As String
End Class
