Imports System.Xml
Imports System.IO
Imports Belleno.Cryptography

''' <summary>
''' Makes sure the encrypted generic-info file exists. A plain GenericInfo.xml in the startup folder
''' is encrypted and moved aside, and a default folder tree is created if the target file is still
''' missing.
''' </summary>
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

                Dim key As Integer = Utility.EncStringInFile(xDoc.InnerXml, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
                If key.Equals(0) Then
                    File.Move(Application.StartupPath & "\GenericInfo" & ".xml", Application.StartupPath & "\BkpGenericInfo")
                End If

            End If
            ' This check uses the constructor argument, so the default tree is created only when
            ' that path is absent.
            If Not File.Exists(m_GenericInfoFile) Then CreateCryptoGenericInfo()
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
        ' L'albero che legge MdlXmlManage: le cartelle sotto Database-Accessi, le macro sotto Belleno.
        Dim accessi As XmlElement = doc.CreateElement("Database-Accessi")
        ' Both folders get the same attributes. descr replaces the hyphen with a space
        ' ("Database-Accessi" becomes "Database Accessi"), and img is chosen by comparing object
        ' identity with accessi.
        For Each nodo As XmlElement In New XmlElement() {accessi, CType(message, XmlElement)}
            nodo.SetAttribute("descr", nodo.Name.Replace("-", " "))
            nodo.SetAttribute("lng", nodo.Name)
            nodo.SetAttribute("img", If(nodo Is accessi, "database", "macro"))
            nodo.SetAttribute("editable", "False")
            nodo.SetAttribute("type", "cartella")
            nodo.SetAttribute("isexpanded", "True")
        Next
        doc.AppendChild(root)
        root.AppendChild(accessi)
        accessi.AppendChild(message)

        ' Returns True only when the helper returns 0; the constructor ignores the result.
        If Utility.EncStringInFile(doc.InnerXml, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>").Equals(0) Then
            create = True
        End If

        Return create

    End Function

End Class
