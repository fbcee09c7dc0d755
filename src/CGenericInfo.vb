Imports System.Xml
Imports System.IO
Imports Belleno.Cryptography

Public Class CGenericInfo
    ' Log4Net
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_GenericInfoFile As String

    Public Sub New(ByVal GenericInfoFile As String)
        m_GenericInfoFile = GenericInfoFile
        Try
            'Se esiste in chiaro lo crittografo e sposto l'originale
            If File.Exists(Application.StartupPath & "\GenericInfo" & ".xml") Then
                Dim xDoc As New XmlDocument()
                xDoc.Load(Application.StartupPath & "\GenericInfo" & ".xml")

                Dim key As Integer = Utility.EncStringInFile(xDoc.InnerXml, main.GENERIC_INFO_XML, "!HyperBelleno()")
                If key.Equals(0) Then
                    File.Move(Application.StartupPath & "\GenericInfo" & ".xml", Application.StartupPath & "\BkpGenericInfo")
                End If

            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub


    Private Sub LoadXml()
    End Sub

    Private Function CreateCryptoGenericInfo() As Boolean
        Dim create As Boolean = False
        Dim doc As New XmlDocument()
        Dim root As XmlNode = doc.CreateNode(XmlNodeType.Element, "items", "")

        Dim message As XmlNode = doc.CreateNode(XmlNodeType.Element, "Belleno", "")

        If Utility.EncStringInFile(doc.InnerXml, main.GENERIC_INFO_XML, "!HyperBelleno()").Equals(0) Then
            create = True
        End If

        Return create

    End Function

End Class
