''' <summary>
''' The type of main.mWindowMessagingClass. No job sets or reads that field, so the class has no
''' members.
''' </summary>
Public Class HandleWinMessages
End Class
