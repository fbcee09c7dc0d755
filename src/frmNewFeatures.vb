' Placeholder until its stage writes it.
Public Class frmNewFeatures
    Inherits System.Windows.Forms.Form
    Public Sub New(ByVal title As String, ByVal body As String, ByVal footer As String, ByVal yesNo As Boolean)
    End Sub
End Class
