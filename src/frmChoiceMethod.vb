' Placeholder until its stage writes it.
Public Class frmChoiceMethod
    Inherits System.Windows.Forms.Form
    Public typeDestination As Integer
End Class
