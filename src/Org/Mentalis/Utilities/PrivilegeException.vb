' Exception thrown when a token-privilege, shutdown or suspend call fails.
Namespace Org.Mentalis.Utilities
Public Class PrivilegeException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
End Namespace
