' Placeholder until its stage writes it.
Partial Public Class Help
    Public Shared Sub ShowGuida(ByVal avvio As Boolean)
        Throw New NotImplementedException()
    End Sub
    Public Shared Sub ShowNews()
        Throw New NotImplementedException()
    End Sub
    Public Shared Sub ShowIntro()
        Throw New NotImplementedException()
    End Sub
    Public Shared Sub ShowManual()
        Throw New NotImplementedException()
    End Sub
    Public Shared Sub ShowSupport()
        Throw New NotImplementedException()
    End Sub
    Public Shared Sub ShowInfo()
        Throw New NotImplementedException()
    End Sub
End Class
