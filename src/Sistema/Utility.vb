Imports Belleno.Org.Mentalis.Utilities
Imports Belleno.Win32
Imports log4net
Imports System.Security.Principal

Namespace Sistema
Public Class Utility
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    'effettua il reboot di windows
    Public Shared Sub Reboot()
        WindowsController.ExitWindows(RestartOptions.Reboot, True)
    End Sub

    'Fornisce il nome della versione di windows corrente
    Public Shared Function VersioneWindows() As String

        Try

            Dim os As OperatingSystem

            Dim strVersione As String

            strVersione = ""

            os = Environment.OSVersion

            Select Case os.Platform
                Case PlatformID.Win32Windows
                    ' Windows 9x versions differ by minor number: 4.0 is 95, 4.10 is 98 and 4.90
                    ' is Me. Any other minor number leaves the string empty.
                    Select Case os.Version.Minor
                        Case 0
                            strVersione = "Windows 95"
                        Case 10
                            Select Case os.Version.Revision.ToString
                                Case "2222A"
                                    strVersione = "Windows 98 Second Edition"
                                Case Else
                                    strVersione = "Windows 98"
                            End Select
                        Case 90
                            strVersione = "Windows Me"
                    End Select
                Case PlatformID.Win32NT
                    Select Case os.Version.Major
                        Case 3
                            strVersione = "Windows NT 3.51"
                        Case 4
                            strVersione = "Windows NT 4.0"
                        Case 5
                            If os.Version.Minor = 0 Then
                                ' CheckUserRights looks for this exact text, so changing it
                                ' changes the administrator check.
                                strVersione = "Windows 2000"
                            Else
                                ' Every 5.x other than 5.0, such as 5.1 and 5.2, is reported as
                                ' XP.
                                strVersione = "Windows XP"
                            End If

                            Dim OsVer As New Win32.SO.OSVERSIONINFO()

                            ' 148 bytes is the ANSI OSVERSIONINFO size: five 4-byte fields (20)
                            ' plus the 128-character szCSDVersion buffer.
                            OsVer.dwOSVersionInfoSize = 148

                            Win32.SO.GetVersionEx(OsVer)

                            If (Len(OsVer.szCSDVersion) = 0) Then
                                strVersione &= " - No Service Pack Installed"
                            Else
                                strVersione &= " - " & OsVer.szCSDVersion
                            End If
                        ' Every version with major 6 or higher is reported as "Vista", with no
                        ' service pack text.
                        Case Is >= 6
                            strVersione = "Vista"
                    End Select
                ' Unknown platforms give an empty string, the same result as a caught exception.
                Case Else
                    strVersione = ""
            End Select

            Return strVersione

        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Porta la finestra in primo piano anche quando il primo piano è di un altro programma:
    ''' l'input del suo thread viene agganciato a quello del thread in primo piano il tempo della
    ''' chiamata.
    ''' </summary>
    Public Shared Function ForceForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        Try
            Dim threadPrimoPiano As Integer = WindowsManagement.GetWindowThreadProcessId(New IntPtr(WindowsManagement.GetForegroundWindow()), IntPtr.Zero)
            Dim threadApp As Integer = WindowsManagement.GetCurrentThreadId()
            If threadPrimoPiano = 0 OrElse threadPrimoPiano = threadApp Then
                Return WindowsManagement.SetForegroundWindow(hWnd)
            End If
            WindowsManagement.AttachThreadInput(threadPrimoPiano, threadApp, True)
            WindowsManagement.BringWindowToTop(hWnd)
            Dim esito As Boolean = WindowsManagement.SetForegroundWindow(hWnd)
            WindowsManagement.AttachThreadInput(threadPrimoPiano, threadApp, False)
            Return esito
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function
    Public Shared Function DecryptOldToolbarMacro(ByVal path As String) As String
        ' Legge una macro della vecchia toolbar (file .mnk) e ne ritorna l'XML, da salvare come
        ' .mmnk; "" se il file non si decifra o non è XML. Il file .mnk è cifrato per intero con il
        ' Rijndael di Crypter (mySecurity.DecFile) e la chiave mnkCryptKey, che non dipende dal PIN:
        ' per questo il ripristino da cartella lo passa così com'è, mentre quello dal server toglie
        ' prima la cifratura col PIN aggiunta all'invio.
        Dim tmpFile As String = ""
        Try
            If Not System.IO.File.Exists(path) Then Return ""
            tmpFile = System.IO.Path.GetTempFileName()
            If mySecurity.DecFile(main.mnkCryptKey, path, tmpFile, Crypter.CryptAlgorithms.Rijndael) <> 0 Then Return ""

            Dim xmlDoc As New System.Xml.XmlDocument()
            xmlDoc.Load(tmpFile)
            If xmlDoc.DocumentElement Is Nothing Then Return ""
            ' Senza dichiarazione xml, come gli altri file .mmnk
            Return xmlDoc.DocumentElement.OuterXml
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return ""
        Finally
            Try
                If tmpFile <> "" AndAlso System.IO.File.Exists(tmpFile) Then System.IO.File.Delete(tmpFile)
            Catch ex As Exception
                log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            End Try
        End Try
    End Function
End Class
End Namespace
