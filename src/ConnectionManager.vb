''' <summary>
''' Decides in two stages whether the internet can be reached. detectConnection asks the Windows
''' connected-state call for a bit mask, and only when that mask shows a LAN, modem or proxy link
''' does it call IsConnectionAvailable, which fetches a fixed web address. Both methods are shared
''' and keep no state.
''' </summary>
Public Class ConnectionManager

    Public Enum Flags As Integer
        INTERNET_CONNECTION_MODEM = &H1
        INTERNET_CONNECTION_LAN = &H2
        INTERNET_CONNECTION_PROXY = &H4
        INTERNET_RAS_INSTALLED = &H10
    End Enum

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Shared Function detectConnection() As Boolean
        Dim Desc As Long

        If Win32.Net.InternetGetConnectedState(Desc, 0) Then

            ' The bits are tested in the order LAN, modem, proxy, so a mask of &H6 logs only LAN.
            ' A mask with none of them leaves the result at its default of False.
            If Desc And Flags.INTERNET_CONNECTION_LAN Then
                log.Debug("LAN connection.")
                detectConnection = IsConnectionAvailable()
            ElseIf Desc And Flags.INTERNET_CONNECTION_MODEM Then
                log.Debug("Modem connection.")
                detectConnection = IsConnectionAvailable()
            ElseIf Desc And Flags.INTERNET_CONNECTION_PROXY Then
                log.Debug("Proxy connection.")
                detectConnection = IsConnectionAvailable()
            Else
                ' no connection
            End If
        Else
            log.Debug("Not connected.")
            detectConnection = False
        End If

    End Function

    Public Shared Function IsConnectionAvailable() As Boolean

    ' Declarations
    Dim objUri As System.Uri
    Dim objWebReq As System.Net.WebRequest
    Dim objResp As System.Net.WebResponse

    ' Transform string into a Uri.
    objUri = New System.Uri("http://www.connectivity-check.example")

    objWebReq = System.Net.WebRequest.Create(objUri)

    objResp = Nothing
    ' If actually retrieves a response, then the resource exists.
    Try
        ' Any response counts as success. An error status makes GetResponse throw, so the Catch
        ' returns False.
        objResp = objWebReq.GetResponse
        objResp.Close()
        objWebReq = Nothing
        IsConnectionAvailable = True
    Catch ex As Exception
        ' Any error, such as a 404, means the resource doesn't exist.
        Try
            objResp.Close()
            objWebReq = Nothing
        Catch ex2 As Exception
            ' Ignore.
        End Try

        IsConnectionAvailable = False
    End Try

End Function
End Class
