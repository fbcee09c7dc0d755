Imports System.Xml
Imports log4net

Namespace XML
Class XMLManage

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Procedura che aggiunge un nuovo elemento Xml node con Nome uguale a nameNode 
    ''' e con il valore value quale attributo dell'elemento.
    ''' </summary>
    ''' <param name="doc">Xml Document.</param>
    ''' <param name="nameNode">Nome dell'Xml Node.</param>
    ''' <param name="value">Valore dell'attributo dell'elemento.</param>
    ''' <remarks></remarks>
    Public Shared Sub AddNewNode(ByVal doc As XmlElement, ByVal nameNode As String, ByVal value As Object)
        Try
            'Creiamo il nuovo nodo
            Dim newNode As XmlElement = doc.OwnerDocument.CreateElement(nameNode)
            newNode.SetAttribute("Value", CStr(value))
            'Appendiamo il nodo all'elemento genitore
            doc.AppendChild(newNode)

        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
        End Try
    End Sub

    ''' <summary>
    ''' Funzione che ricava il valore di un elemento.
    ''' </summary>
    ''' <param name="elem">Elemento da cui ricavare il valore.</param>
    ''' <param name="nameNode">Nome dell'elemento.</param>
    ''' <returns>
    ''' Con eccezioni ritorna Valore Null.
    ''' Altrimenti il valore del Nodo
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function GetValueNode(ByVal elem As XmlElement, ByVal nameNode As String) As Object
        Dim value As Object = Nothing
        Try
            value = elem.GetElementsByTagName(nameNode)(0).Attributes("Value").InnerText
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & (vbCr & vbLf & "Sorgente eccezione: " & ex.StackTrace))
        End Try
        Return value
    End Function
End Class
End Namespace
