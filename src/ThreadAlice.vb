''' <summary>
''' Declared for frmController.LoginAlice, which nothing reaches (it is private and no menu item
''' or event is attached to it). Not written: nothing here is used.
''' </summary>
Public Class ThreadAlice
    Public macropath As String
    Public Sub Launch()
        Throw New NotImplementedException()
    End Sub
End Class
