' Placeholder until its stage writes it.
Public Class frmBackupRestore
    Inherits System.Windows.Forms.Form
    Public Enum MODE
        BACKUP
        RESTORE
    End Enum
    Public Modalita As MODE
    Public NumeroMacroDataBase As Integer
    Public NumeroMacroBackup As Integer
    Public DataUltimoBackup As Date
    Public btnOk As Button
    Public btnAnnulla As Button
    Public pbBackupRestore As ProgressBar
End Class
