' Keeps the application's tree of folders and macros, and a separate settings document, as XML
' that is stored encrypted on disk. Almost every public method follows one cycle. It reads the
' whole file through Utility.DecFileInString with a fixed password into a fresh XmlDocument, and
' uses GetTagName to turn a display text into an element name. It then fetches the first element
' with that name, reads or changes it, and for changes writes the whole document back with
' Utility.EncStringInFile. Because lookups end in GetElementsByTagName(...).Item(0), element names
' must be unique for a method to reach the node it means. Methods that take an XmlDocument ByRef
' change it only in memory and leave saving to the caller, and most failures are logged and
' swallowed rather than thrown.
Imports Belleno.Cryptography
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports log4net
Imports System.Reflection
Module MdlXmlManage
    ''' <summary>
    ''' Logger keyed on the module's own type; each Catch below writes a numbered tag such as "#1#"
    ''' so a log line can be traced back to the method that raised it.
    ''' </summary>
    Private ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Path of the settings document read by GetTreeConfig and the first SetTreeConfig; it is a
    ''' separate path from main.GENERIC_INFO_XML, which every tree method uses, and it is built from
    ''' the startup folder when the module is first used.
    ''' </summary>
    Public GENERIC_INFO_XML_CONFIG As String = Application.StartupPath & "\config.xml"
    'Metodo di caricamento file xml
    Public Function LoadXmlFile(ByVal FileToLoad As String) As XmlDocument
        ' Loads a plain, unencrypted XML file; a missing or malformed file throws to the caller,
        ' as there is no Catch here.
        LoadXmlFile = New XmlDocument
        LoadXmlFile.Load(FileToLoad)
    End Function

    'Aggiunge cartelle al file xml Config per i dati generici di configurazione
    Public Function AddFolder(ByVal Node As TreeNode, ByVal FolderName As String) As Integer
        ' Adds a child folder under the clicked tree node and saves the file. The TreeView gets
        ' the new node only after the save returns 0, so screen and file stay in step when the
        ' write fails. Example: FolderName "My Folder" becomes <My-Folder descr="My Folder"
        ' img="default" editable="True" type="cartella"/>. Only spaces are replaced, so a name
        ' holding other characters not allowed in an element name makes CreateNode throw, which
        ' the Catch logs.
        Dim NodeEditable As Boolean
        Dim CryptedString As String = ""
        Dim newTn As TreeNode
        Dim TagName As String

        Dim XmlDoc As New XmlDocument

        TagName = ""
        Dim CurrNodeList As XmlNodeList
        Dim CurrNode As XmlNode
        Dim RetCode As Integer

        Try
            ' Only a return of 0 loads the text; otherwise XmlDoc stays empty, DocumentElement is
            ' Nothing, no tag is found and the steps below end in the Catch.
            RetCode = Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
            If RetCode.Equals(0) Then
                XmlDoc.InnerXml = CryptedString
            End If
            'Ottengo il Tag relativo al nodo cliccato.
            Dim RootNode As XmlNode
            RootNode = XmlDoc.DocumentElement
            ' The node's display text is matched against descr attributes to get an element name,
            ' and the element is then refetched by that name, so the first element in the document
            ' bearing it is the one that gets the child.
            GetTagName(Node.Text, RootNode, "descr", TagName)
            'Controllo il figlio cliccato se è editable posso aggiungere un figlio.
            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
            CurrNode = CurrNodeList.Item(0)
            'Controllo se il nodo su cui sto scorrendo è modificabile
            NodeEditable = IsEditable(CurrNode) Or CurrNode.Name = "Database-Accessi"
            If NodeEditable Then
                'aggiungo il nodo figlio al nodo elemento in questione
                Dim ChildNodeElement, ChildNodeAttr As XmlNode
                'Creo l'elemento
                ChildNodeElement = XmlDoc.CreateNode(XmlNodeType.Element, FolderName.Replace(" ", "-"), "")
                'Creo gli attributi del elemento
                ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "descr", "")
                ChildNodeAttr.Value = FolderName
                ChildNodeElement.Attributes.Append(ChildNodeAttr)
                ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "img", "")
                ChildNodeAttr.Value = "default"
                ChildNodeElement.Attributes.Append(ChildNodeAttr)
                ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "editable", "")
                ChildNodeAttr.Value = "True"
                ChildNodeElement.Attributes.Append(ChildNodeAttr)
                ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "type", "")
                ChildNodeAttr.Value = "cartella"
                ChildNodeElement.Attributes.Append(ChildNodeAttr)
                'appendo l'elemento creato al child node current
                CurrNode.AppendChild(ChildNodeElement)
                'Salvo il treeview aggiornato.
                RetCode = Utility.EncStringInFile(XmlDoc.InnerXml, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
                If RetCode.Equals(0) Then
                    'aggiungo il nodo al treeview solo se salvato
                    newTn = Node.Nodes.Add(FolderName)
                End If
                XmlDoc = Nothing
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    'Rimouve le cartelle de file xml Config per i dati generici di configurazione
    Public Function DelFolder(ByVal Node As TreeNode, ByVal FolderName As String) As Integer
        ' Removes the clicked node's element, with everything beneath it, from the file. The
        ' TreeView is left untouched here, and the file is rewritten only when DelChildNode
        ' counted at least one removal.
        Dim TagName As String
        Dim CryptedString As String
        Dim XmlDoc As New XmlDocument
        TagName = ""
        CryptedString = ""

        Try
            Dim RetCode As Integer = Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
            If RetCode.Equals(0) Then
                XmlDoc.InnerXml = CryptedString
            End If
            'Ottengo il Tag relativo al nodo cliccato.
            Dim RootNode As XmlNode
            RootNode = XmlDoc.DocumentElement
            GetTagName(Node.Text, RootNode, "descr", TagName)

            Dim CurrNodeList As XmlNodeList
            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
            Dim CurrNode As XmlNode
            CurrNode = CurrNodeList.Item(0)
            Dim RowDeleted As Integer
            ' RowDeleted starts at 0 and DelChildNode adds to it, so any element found makes it
            ' positive; a node with two children under a parent gives 3.
            DelChildNode(CurrNode, RowDeleted)
            If RowDeleted > 0 Then
                'Salvo il treeview aggiornato.
                RetCode = Utility.EncStringInFile(XmlDoc.InnerXml, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
                If RetCode.Equals(0) Then


                End If
            End If
            XmlDoc = Nothing
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Deletes the macro file named in the document for AppName from StartupPath\macros\&lt;value
    ''' of main.mnkCertificato("")&gt;\, keeping only the stored name's part after its last
    ''' backslash. Example: stored "C:\old\sales.mcr" gives "sales.mcr"; with no backslash
    ''' LastIndexOf is -1, +1 gives 0 and the whole name is kept. Returns 1 when deleted, 0 when no
    ''' such file, -1 on an exception.
    ''' </summary>
    Public Function DelMacroFileTb(ByVal AppName As String, ByRef XmlDoc As XmlDocument) As Integer
        Dim MacroFileName As String
        Try
            MacroFileName = GetValueFromXmlTag("MacroFileName", "Value", XmlDoc, AppName)
            ' When GetValueFromXmlTag finds no macro it returns "", the path then ends at the
            ' folder itself, File.Exists is False for a folder and the result is 0.
            If File.Exists(Application.StartupPath & "\macros\" & main.mnkCertificato("") & "\" & MacroFileName.Substring(MacroFileName.LastIndexOf("\") + 1)) Then
                File.Delete(Application.StartupPath & "\macros\" & main.mnkCertificato("") & "\" & MacroFileName.Substring(MacroFileName.LastIndexOf("\") + 1))
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Same as DelMacroFileTb with the same return codes, but the stored name is used as it stands,
    ''' so it must already be relative to the macros folder.
    ''' </summary>
    Public Function DelMacroFile(ByVal AppName As String, ByRef XmlDoc As XmlDocument) As Integer
        Dim MacroFileName As String
        Try
            MacroFileName = GetValueFromXmlTag("MacroFileName", "Value", XmlDoc, AppName)
            If File.Exists(Application.StartupPath & "\macros\" & main.mnkCertificato("") & "\" & MacroFileName) Then
                File.Delete(Application.StartupPath & "\macros\" & main.mnkCertificato("") & "\" & MacroFileName)
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Deletes from the in-memory XmlDoc the parent of the element whose Attr matches the search
    ''' text, together with that parent's whole subtree. When DelParent is False the text after the
    ''' first "-" is searched: "M-sales-report" gives "sales-report", and a text without "-" is used
    ''' whole because IndexOf returns -1. Returns 1 after the first removal, 0 when no element
    ''' matches, -1 on an exception.
    ''' </summary>
    Public Function DelXmlNode(ByVal NodeDesc As String, ByRef XmlDoc As XmlDocument, ByVal Attr As String, ByVal DelParent As Boolean) As Integer
        Dim TextToSearch As String
        Try
            Dim RootNode As XmlNode
            RootNode = XmlDoc.DocumentElement
            Dim TagName As String
            TagName = ""
            If Not DelParent Then
                TextToSearch = NodeDesc.Substring(NodeDesc.IndexOf("-") + 1)
            Else
                TextToSearch = NodeDesc
            End If
            GetTagName(TextToSearch, RootNode, Attr, TagName)
            Dim CurrNodeList As XmlNodeList
            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
            For iCount As Integer = 0 To CurrNodeList.Count - 1
                Dim CurrNode As XmlNode = CurrNodeList.Item(iCount)
                ' OuterXml always begins with "<", so any hit is above 0; it is a substring test,
                ' so the search text also matches longer values that contain it.
                If CurrNode.OuterXml.IndexOf(TextToSearch) > 0 Then
                    Dim RowDeleted As Integer
                    ' The parent is what goes, not the matched node; DelParent only changes how
                    ' the search text is cut.
                    Dim RetVal As Integer = DelChildNode(CurrNode.ParentNode, RowDeleted)
                    If RetVal.Equals(1) Then
                        Return 1
                    Else
                        DelXmlNode = 0
                    End If
                End If
            Next
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Removes from the in-memory XmlDoc the matched element itself, with its subtree, and stops at
    ''' the first match. When DelParent is False the text after the first "·" is trimmed and
    ''' searched, so "Tools · sales" gives "sales". Returns 1 after a removal, 0 when nothing
    ''' matched, -1 on an exception.
    ''' </summary>
    Public Function DelXmlNodeTb(ByVal NodeDesc As String, ByRef XmlDoc As XmlDocument, ByVal Attr As String, ByVal DelParent As Boolean) As Integer
        Dim RetCode As Integer = 0
        Dim TextToSearch As String
        Try
            Dim RootNode As XmlNode
            RootNode = XmlDoc.DocumentElement
            Dim TagName As String
            TagName = ""
            If Not DelParent Then
                TextToSearch = NodeDesc.Substring(NodeDesc.IndexOf("·") + 1).Trim
            Else
                TextToSearch = NodeDesc
            End If
            GetTagName(TextToSearch, RootNode, Attr, TagName)
            Dim CurrNodeList As XmlNodeList
            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
            For iCount As Integer = 0 To CurrNodeList.Count - 1
                Dim CurrNode As XmlNode = CurrNodeList.Item(iCount)
                If CurrNode.OuterXml.IndexOf(TextToSearch) > 0 Then
                    CurrNode.ParentNode.RemoveChild(CurrNode)
                    RetCode = 1
                    Exit For
                End If
            Next
            Return RetCode
        Catch ex As Exception
            log.Error("#6# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Renames a folder by changing only its descr attribute; the element name set at creation
    ''' stays, so renaming "My Folder" to "Docs" gives &lt;My-Folder descr="Docs"&gt;, and later
    ''' lookups still work because they match descr. An element without descr throws at the
    ''' assignment, which is logged, and the file is not rewritten.
    ''' </summary>
    Public Function ModFolderName(ByVal Node As TreeNode, ByVal NewFolderName As String) As Integer
        Dim XmlDoc As New XmlDocument
        Dim TagName As String
        TagName = ""
        Dim CryptedString As String = ""
        Try
            If Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>").Equals(0) Then
                XmlDoc.InnerXml = CryptedString
            End If
            'Ottengo il Tag relativo al testo del tn selezionato.
            Dim RootNode As XmlNode
            RootNode = XmlDoc.DocumentElement
            GetTagName(Node.Text, RootNode, "descr", TagName)
            Dim CurrNodeList As XmlNodeList
            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
            Dim CurrNode As XmlNode
            CurrNode = CurrNodeList.Item(0)
            CurrNode.Attributes("descr").Value = NewFolderName
            If Utility.EncStringInFile(XmlDoc.InnerXml, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>").Equals(0) Then

            End If
            XmlDoc = Nothing
        Catch ex As Exception
            log.Error("#7# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Reads one setting from the settings document: the element whose descr equals the key returns
    ''' its text as a String, or a default when empty (SplitDistance 282, IconLvSize 48, IconTvSize
    ''' 24, IconTbSize 48, TbText 0, IconStyle "vista"). Because the result is Object, callers get a
    ''' String when a value is stored and an Integer for the numeric defaults. An unknown key or any
    ''' failure returns Nothing.
    ''' </summary>
    Public Function GetTreeConfig(ByVal XmlNodeToSearch As String) As Object
        Dim XmlDoc As New XmlDocument
        Dim TagName As String
        TagName = ""
        Dim CryptedString As String = ""

        Try
            Dim RetCode As Integer = Utility.DecFileInString(CryptedString, GENERIC_INFO_XML_CONFIG, "<ENCRYPTION_PASSWORD>")
            If RetCode.Equals(0) Then
                XmlDoc.InnerXml = CryptedString
            End If
            'Ottengo il Tag relativo al nodo cliccato.
            Dim RootNode As XmlNode
            RootNode = XmlDoc.DocumentElement
            GetTagName(XmlNodeToSearch, RootNode, "descr", TagName)

            Dim CurrNodeList As XmlNodeList
            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
            Dim CurrNode As XmlNode
            CurrNode = CurrNodeList.Item(0)

            Select Case XmlNodeToSearch
                Case "SplitDistance"
                    ' An element with no text has InnerText "" rather than Nothing, so the Equals
                    ' test is the one that decides; Or still evaluates both operands.
                    If CurrNode.InnerText.Equals("") Or CurrNode.InnerText Is Nothing Then
                        Return 282

                    Else
                        Return CurrNode.InnerText
                    End If
                Case "IconLvSize"
                    If CurrNode.InnerText.Equals("") Or CurrNode.InnerText Is Nothing Then
                        Return 48

                    Else
                        Return CurrNode.InnerText
                    End If

                Case "IconTvSize"
                    If CurrNode.InnerText.Equals("") Or CurrNode.InnerText Is Nothing Then
                        Return 24

                    Else
                        Return CurrNode.InnerText
                    End If
                Case "IconTbSize"
                    If CurrNode.InnerText.Equals("") Or CurrNode.InnerText Is Nothing Then
                        Return 48

                    Else
                        Return CurrNode.InnerText
                    End If
                Case "TbText"
                    If CurrNode.InnerText.Equals("") Or CurrNode.InnerText Is Nothing Then
                        Return 0

                    Else
                        Return CurrNode.InnerText
                    End If
                Case "IconStyle"
                    If CurrNode.InnerText.Equals("") Or CurrNode.InnerText Is Nothing Then
                        Return "vista"

                    Else
                        Return CurrNode.InnerText
                    End If
            End Select

        Catch ex As Exception
            log.Error("#8# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Stores NewValue as the text of the element whose descr equals the key, which replaces any
    ''' children of that element, then rewrites the settings file. VB converts NewValue to a String
    ''' on assignment, so 300 is stored as "300". An unknown key finds no element, the assignment
    ''' throws and is logged, and nothing is written.
    ''' </summary>
    Public Sub SetTreeConfig(ByVal XmlNodeToSearch As String, ByVal NewValue As Object)
        Dim XmlDoc As New XmlDocument
        Dim TagName As String
        TagName = ""
        Dim CryptedString As String = ""

        Try
            If Utility.DecFileInString(CryptedString, GENERIC_INFO_XML_CONFIG, "<ENCRYPTION_PASSWORD>").Equals(0) Then
                XmlDoc.InnerXml = CryptedString
            End If
            'Ottengo il Tag relativo al nodo cliccato.
            Dim RootNode As XmlNode
            RootNode = XmlDoc.DocumentElement
            GetTagName(XmlNodeToSearch, RootNode, "descr", TagName)

            Dim CurrNodeList As XmlNodeList
            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
            Dim CurrNode As XmlNode
            CurrNode = CurrNodeList.Item(0)

            CurrNode.InnerText = NewValue
            If Utility.EncStringInFile(XmlDoc.InnerXml, GENERIC_INFO_XML_CONFIG, "<ENCRYPTION_PASSWORD>").Equals(0) Then

            End If
        Catch ex As Exception
            log.Error("#9# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the first five entries into main.configMnk by index: 0 SplitDistance, 1 IconTvSize, 2
    ''' IconLvSize, 3 IconTbSize, 4 TbText; callers must build the array in this order, which puts
    ''' Tv before Lv. Pass 5 matches no Case. An array shorter than five throws at the first missing
    ''' index: earlier assignments stay on main.configMnk, SaveCryptoXML is not reached and the
    ''' error is logged.
    ''' </summary>
    Public Sub SetTreeConfig(ByVal ObjConfig() As Object)
        Try
            Dim i As Integer = 0
            For i = 0 To 5
                Select Case i
                    Case 0
                        main.configMnk.SplitDistance = ObjConfig(i)
                    Case 1
                        main.configMnk.IconTvSize = ObjConfig(i)
                    Case 2
                        main.configMnk.IconLvSize = ObjConfig(i)
                    Case 3
                        main.configMnk.IconTbSize = ObjConfig(i)
                    Case 4
                        main.configMnk.TbText = ObjConfig(i)

                End Select
            Next
            ' Saving is left to main.configMnk; this overload does not touch
            ' GENERIC_INFO_XML_CONFIG itself.
            main.configMnk.SaveCryptoXML()
        Catch ex As Exception
            log.Error("#10# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Finds the element by its lng attribute and sets isexpanded only where that attribute already
    ''' exists; it never adds one, and the whole file is rewritten even when nothing changed. There
    ''' is no Try, so a missing element makes CurrNode Nothing and the NullReferenceException
    ''' reaches the caller.
    ''' </summary>
    Public Sub SetPropertyIsExpanded(ByVal XmlNodeToSearch As String, ByVal BExpanded As String)
        Dim XmlDoc As New XmlDocument
        Dim CryptedString As String = ""
        Dim RetCode As Integer
        RetCode = Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
        If RetCode.Equals(0) Then
            XmlDoc.InnerXml = CryptedString
        End If
        'Ottengo il Tag relativo al nodo cliccato.
        Dim RootNode As XmlNode
        RootNode = XmlDoc.DocumentElement
        Dim TextToSearch As String
        TextToSearch = ""
        GetTagName(XmlNodeToSearch, RootNode, "lng", TextToSearch)

        Dim CurrNodeList As XmlNodeList
        CurrNodeList = XmlDoc.GetElementsByTagName(TextToSearch)
        Dim CurrNode As XmlNode
        CurrNode = CurrNodeList.Item(0)

        Dim Attr As XmlAttribute
        Attr = CurrNode.Attributes("isexpanded")
        If Not Attr Is Nothing Then
            CurrNode.Attributes("isexpanded").Value = BExpanded
        End If
        RetCode = Utility.EncStringInFile(XmlDoc.InnerXml, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
        If RetCode.Equals(0) Then

        End If
    End Sub
    'Scorre il documento xml per trovare il msp figlio che contiene il testo corrispondente.
    Public Function GetTagName(ByVal StrText As String, ByVal xml_node As XmlNode, ByVal AttrName As String, ByRef TagName As String) As Integer
        ' Depth-first walk that writes into TagName the name of the first element found whose
        ' AttrName attribute equals StrText. It never clears TagName, so callers pass "" in and
        ' read "" back when nothing matched. For "descr" a child also reports its parent's name
        ' when the parent's descr matches.
        Try
            'Verifica se ci sono dei nodi figli.
            If xml_node.ChildNodes.Count > 0 Then
                'scorre gli elementi figli del nodo elemento corrente.
                Dim child_node As XmlNode
                For Each child_node In xml_node.ChildNodes
                    'controlla se esiste per il figlio corrente dell'attributo Attr
                    If Not child_node.Attributes Is Nothing Then
                        If Not child_node.Attributes(AttrName) Is Nothing Then
                            If child_node.Attributes.Count > 0 Then
                                If AttrName = "descr" Then
                                    If Not child_node.ParentNode.Attributes(AttrName) Is Nothing Then
                                        'Successivo controllo per evitare errori
                                        If Not child_node.ParentNode Is Nothing Then
                                            If child_node.ParentNode.Attributes(AttrName).Value = StrText Then
                                                TagName = child_node.ParentNode.Name
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                ElseIf AttrName = "Value" Then
                                    If Not child_node.Attributes(AttrName) Is Nothing Then
                                        If Not child_node Is Nothing Then
                                            If child_node.Attributes(AttrName).Value = StrText Then
                                                TagName = child_node.Name
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If
                                ' This general test runs for every attribute name, "descr" and
                                ' "Value" included, and checks the child itself.
                                If child_node.Attributes(AttrName).Value = StrText Then
                                    TagName = child_node.Name
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    ' Recursion shares TagName by reference; once a deeper call fills it, the walk
                    ' ends the next time this check runs.
                    If TagName = "" Then
                        GetTagName(StrText, child_node, AttrName, TagName)
                    Else
                        Exit Function
                    End If
                Next child_node

            End If
        Catch ex As Exception
            log.Error("#11# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    'Ritorna il valore del nodo specificato per estrazione valori specifici per le macro
    Public Function GetValueFromXmlTag(ByVal TagName As String, ByVal Attr As String, ByRef xml_doc As XmlDocument, ByVal AppName As String) As String
        ' Pairs the i-th TagName element with the i-th MacroName element by position, so both
        ' lists must be in the same order. The first pair whose MacroName contains AppName
        ' supplies that element's Attr value: with MacroName elements "Notes" and "Calc" and
        ' AppName "Calc", the second TagName element answers. Being a substring test, "Calc" also
        ' matches "Calculator". Fewer MacroName than TagName elements makes Item return Nothing;
        ' the error is logged and "" returned. A Nothing xml_doc throws to the caller, as the
        ' lookups sit before the Try.
        GetValueFromXmlTag = ""
        'Ottengo il Tag relativo al nodo cliccato.
        Dim CurrNodeList As XmlNodeList
        CurrNodeList = xml_doc.GetElementsByTagName(TagName)
        Dim MCurrNodeList As XmlNodeList
        MCurrNodeList = xml_doc.GetElementsByTagName("MacroName")
        Try
            For iCount As Integer = 0 To CurrNodeList.Count - 1
                Dim SubNode As XmlNode = CurrNodeList.Item(iCount)
                Dim MacroSubNode As XmlNode = MCurrNodeList.Item(iCount)
                If MacroSubNode.OuterXml.IndexOf(AppName) > 0 Then
                    GetValueFromXmlTag = SubNode.Attributes(Attr).Value
                    Exit For
                Else
                    GetValueFromXmlTag = ""
                End If

            Next
        Catch ex As Exception
            log.Error("#12# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

    'Ricerca valori da passare a label per indicazioni su stringa connessione o script.
    Public Function GetTextNodeFromTag(ByVal TagName As String) As String
        ' Returns the lng attribute of the first element named TagName, or "" when element or
        ' attribute is missing; the file read sits outside the Try, so a throw there reaches the
        ' caller.
        GetTextNodeFromTag = ""
        'Ottengo il Tag relativo al nodo cliccato.
        Dim CurrNodeList As XmlNodeList

        Dim XmlDoc As New XmlDocument
        Dim CryptedString As String = ""
        If Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>").Equals(0) Then
            XmlDoc.InnerXml = CryptedString
        End If

        CurrNodeList = XmlDoc.GetElementsByTagName(TagName)

        Dim CurrNode As XmlNode = CurrNodeList.Item(0)
        Try

            GetTextNodeFromTag = CurrNode.Attributes("lng").Value

        Catch ex As Exception
            log.Error("#13# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

    'Ricerca valori da passare a label per indicazioni su stringa connessione o script.
    Public Function GetTextNodeFromTag(ByVal TagName As String, ByVal StrToSearch As String) As String
        ' Scans every element named TagName whose OuterXml contains StrToSearch; there is no Exit,
        ' so the last match in document order supplies the lng value, and none leaves "".
        Try
            GetTextNodeFromTag = ""
            'Ottengo il Tag relativo al nodo cliccato.
            Dim CurrNodeList As XmlNodeList

            Dim XmlDoc As New XmlDocument
            Dim CryptedString As String = ""
            Dim RetCode As Integer
            RetCode = Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>")
            If RetCode.Equals(0) Then
                XmlDoc.InnerXml = CryptedString
            End If

            CurrNodeList = XmlDoc.GetElementsByTagName(TagName)

            For iCount As Integer = 0 To CurrNodeList.Count - 1
                Dim CurrNode As XmlNode = CurrNodeList.Item(iCount)
                If CurrNode.OuterXml.IndexOf(StrToSearch) > 0 Then
                    GetTextNodeFromTag = CurrNode.Attributes("lng").Value
                End If
            Next
        Catch ex As Exception
            log.Error("#14# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    'Funzioni di gestione xml
    Private Function DelChildNode(ByVal xml_node As XmlNode, ByRef RowDeleted As Integer) As Integer
        ' Removes all direct children of xml_node and then xml_node from its parent, counting each
        ' removal in RowDeleted; grandchildren leave with their parent and are not counted.
        ' Example: a node with three children under a parent adds 4. Returns 1, or -1 when an
        ' exception is logged.
        Try
            'Scorre Tutti gli elementi figli del nodo selezionato e li cacella
            Dim child_node As XmlNode
            For Each child_node In xml_node.ChildNodes
                'prima cancella tutti i figli e poi il padre
                xml_node.RemoveChild(child_node)
                RowDeleted = RowDeleted + 1
                If xml_node.ChildNodes.Count > 0 Then
                    ' The recursion works on the same node, not the child, removing the next first
                    ' child each time; the innermost call also removes xml_node from its parent.
                    DelChildNode(xml_node, RowDeleted)
                Else
                    Exit For
                End If
            Next child_node
            ' Back in an outer call the node has no children and ParentNode is Nothing, so outer
            ' calls remove and count nothing more.
            Dim xml_parent As XmlNode = xml_node.ParentNode
            If Not xml_parent Is Nothing Then
                xml_parent.RemoveChild(xml_node)
                RowDeleted = RowDeleted + 1
            End If
            Return 1
        Catch ex As Exception
            log.Error("#15# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return -1
        End Try
    End Function

    'controlla se il nodo è modificabile
    Public Function IsEditable(ByVal xml_node As XmlNode) As Boolean
        ' VB converts the attribute text to Boolean, so values such as "True" or "False" work;
        ' text it cannot convert, or a missing attribute, throws to the caller as nothing here
        ' catches it.
        IsEditable = False
        If xml_node.Attributes("editable").Value Then
            IsEditable = True
        End If
    End Function

    'ottieni il tipo di oggetto
    Public Function GetItemType(ByVal xml_node As XmlNode) As String
        ' A missing type attribute makes Attributes("type") Nothing and throws to the caller.
        GetItemType = ""
        If xml_node.Attributes("type").Value IsNot Nothing Then
            GetItemType = xml_node.Attributes("type").Value
        End If
    End Function


    'Recupera un attributo di un child node
    Public Function GetItemAttribute(ByVal Attr As String, ByVal NodeText As String) As String
        ' NodeText is both the search key and the result slot: the walk replaces it when it finds
        ' a value. With Attr "isexpanded" and NodeText "Docs" the isexpanded value of the element
        ' whose descr is "Docs" comes back, or "Docs" itself when none is found; with "img" the
        ' text is matched against img and the ico attribute is returned.
        GetItemAttribute = ""

        Try
            Dim XmlDoc As New XmlDocument
            Dim CryptedString As String = ""
            If Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>").Equals(0) Then
                XmlDoc.InnerXml = CryptedString
            End If

            LoopForXmlChildForGetAttribute(XmlDoc.DocumentElement, NodeText, Attr)
            GetItemAttribute = NodeText
        Catch ex As Exception
            log.Error("#16# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' VB Select Case does not fall through, so "descr", "editable", "type" and "Value" do nothing;
    ''' only "img" and "isexpanded" produce a result. TagName is key and result at once, so after a
    ''' deeper call replaces it, later siblings are compared with the found value instead of the
    ''' original key.
    ''' </summary>
    Public Sub LoopForXmlChildForGetAttribute(ByVal xml_node As XmlNode, ByRef TagName As String, ByVal AttrToGet As String)
        Dim TextToGet As String = ""
        Try
            'Scorre Tutti gli elementi figli del nodo selezionato
            Dim child_node As XmlNode
            For Each child_node In xml_node.ChildNodes
                ' A text or comment child has no attribute collection, and a child lacking the
                ' read attributes gives Nothing; either throws, the Catch logs it and this level's
                ' walk stops while levels above continue.
                If child_node.Attributes.Count > 0 Then
                    Select Case AttrToGet
                        Case "img"
                            If TagName = child_node.Attributes("img").Value Then
                                TextToGet = child_node.Attributes("ico").Value
                                Exit For
                            End If
                        Case "descr"
                        Case "editable"
                        Case "type"
                        Case "isexpanded"
                            If Not child_node.Attributes(AttrToGet) Is Nothing Then
                                If TagName = child_node.Attributes("descr").Value Then
                                    TextToGet = child_node.Attributes(AttrToGet).Value
                                End If
                            End If
                        Case "Value"
                    End Select
                End If
                LoopForXmlChildForGetAttribute(child_node, TagName, AttrToGet)
            Next child_node
            ' The key is overwritten only when this level or a deeper one found a value.
            If Not TextToGet = "" Then
                TagName = TextToGet
                Exit Sub

            End If
        Catch ex As Exception
            log.Error("#17# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    'Carica le macro disponibili in XmlDoc e ne crea il contenuto in un treeview
    'ad oscopo funzionale
    Public Function LoadMacro(ByVal NodeName As String) As XmlDocument
        ' Rebuilds the children of the element whose descr equals NodeName from main.macros, one
        ' element per macro, saves the file and returns the rebuilt document. The document comes
        ' back even when the write did not return 0; Nothing is returned when anything throws.
        LoadMacro = Nothing
        Try
            Dim XmlDoc As New XmlDocument
            Dim TagName As String
            TagName = ""
            Dim CryptedString As String = ""
            Try
                If Utility.DecFileInString(CryptedString, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>").Equals(0) Then
                    XmlDoc.InnerXml = CryptedString
                End If
                'Ottengo il Tag relativo al nodo cliccato.
                Dim RootNode As XmlNode
                RootNode = XmlDoc.DocumentElement
                GetTagName(NodeName, RootNode, "descr", TagName)

                Dim CurrNodeList As XmlNodeList
                CurrNodeList = XmlDoc.GetElementsByTagName(TagName)
                Dim CurrNode As XmlNode
                CurrNode = CurrNodeList.Item(0)
                'Svuoto eventuali contenuti per ricrearli
                CurrNode.InnerXml = ""
                For iCount As Integer = 0 To main.macros.NumeroMacro - 1
                    ' Example: "Sales Report (2)" becomes "Sales-Report-(2)", then
                    ' "sales-report--2-", giving "M-sales-report--2-". The "M-" prefix keeps the
                    ' name starting with a letter even when the normalized part starts with a
                    ' digit or is empty. Two macros that normalize alike give the same element
                    ' name, and lookups by name reach only the first.
                    Dim MacroName As String = "M-" & NormalizeMacroName(main.macros.ListaMacro(iCount).MacroName.Replace(" ", "-"))
                    'aggiungo il nodo figlio al nodo elemento in questione
                    Dim ChildNodeElement, ChildNodeAttr As XmlNode
                    'Creo l'elemento
                    ChildNodeElement = XmlDoc.CreateNode(XmlNodeType.Element, MacroName, "")
                    'Creo gli attributi del elemento
                    ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "descr", "")
                    ChildNodeAttr.Value = main.macros.ListaMacro(iCount).MacroName
                    ChildNodeElement.Attributes.Append(ChildNodeAttr)
                    ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "img", "")
                    ChildNodeAttr.Value = "macro"
                    ChildNodeElement.Attributes.Append(ChildNodeAttr)
                    ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "editable", "")
                    ChildNodeAttr.Value = "True"
                    ChildNodeElement.Attributes.Append(ChildNodeAttr)
                    ChildNodeAttr = XmlDoc.CreateNode(XmlNodeType.Attribute, "type", "")
                    ChildNodeAttr.Value = "macro"
                    ChildNodeElement.Attributes.Append(ChildNodeAttr)
                    'appendo l'elemento creato al child node current
                    CurrNode.AppendChild(ChildNodeElement)
                Next
                'Salvo il treeview aggiornato.
                If Utility.EncStringInFile(XmlDoc.InnerXml, main.GENERIC_INFO_XML, "<ENCRYPTION_PASSWORD>").Equals(0) Then

                End If
                LoadMacro = XmlDoc
                XmlDoc = Nothing
            Catch ex As Exception
                log.Error("#18# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
                LoadMacro = Nothing
            End Try
        Catch ex As Exception
            log.Error("#19# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Compares MacroName with element names by exact, case-sensitive equality.
    ''' </summary>
    Private Function XmlNodeExist(ByVal MacroName As String, ByVal MyXmlNode As XmlNode) As Boolean
        XmlNodeExist = False
        For Each elem As XmlNode In MyXmlNode.ChildNodes
            If MacroName = elem.Name Then
                XmlNodeExist = True
                Exit For
            Else
                XmlNodeExist(MacroName, elem)
            End If
        Next
    End Function

    'Sostituisce i caratteri non validi per un nome di tag con "-" e toglie i "-" iniziali
    Private Function NormalizeMacroName(ByVal MacroStr As String) As String
        ' Lowercases, turns quotes, the listed punctuation and any other non-name character into
        ' "-", then drops leading dashes. Example: "_Total: 5" gives "-total- 5" after the regex,
        ' "-total--5" after the NCName pass and "total--5" at the end. An all-punctuation name
        ' ends as "".
        Dim Normalized As String = ""
        Try
            Dim MacroRegex As New Regex("[_=!£$%&()/@\?^'·.:,|]")
            Dim Quote As String = """"
            MacroStr = MacroStr.Replace(Quote, "-").ToLower()
            If MacroRegex.IsMatch(MacroStr) Then
                Normalized = Regex.Replace(MacroStr, "[_=!£$%&()/@\?^'·.:,|]", "-")
            Else
                Normalized = MacroStr
            End If
            ' Any other character not allowed in a name, such as "+", "#" or "*", becomes "-" too.
            Normalized = New String(Array.ConvertAll(Normalized.ToCharArray(), Function(c As Char) If(XmlConvert.IsNCNameChar(c), c, "-"c)))
            ' Repeats until the first character is not "-", so "--x" gives "x" and "---" gives "".
            Dim NoLeadingDash As Boolean = False
            If Normalized.StartsWith("-") Then
                Do While Not NoLeadingDash
                    If Normalized.StartsWith("-") Then
                        Normalized = Normalized.Substring(1)
                        NoLeadingDash = False
                    Else
                        NoLeadingDash = True
                    End If
                Loop
            End If
            MacroRegex = Nothing
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Return Normalized
    End Function

End Module
