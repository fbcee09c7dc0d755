#Region " Imports "

Imports xmls = Belleno.XML

Imports System.Xml
Imports System.Security.Cryptography
Imports System.IO

#End Region


''' <summary>
''' Class for the Macro list structure with basic functions
''' </summary>
Public Class CMacroCollection

	''' <summary>
	''' Instance of log4net class to manage logging.
	''' </summary>
	Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)


#Region " Properties "
	Public ReadOnly Property ListaMacro() As CMacro()
		Get
			Return Me.m_lista
		End Get
	End Property

	Public ReadOnly Property NumeroMacro() As Integer
		Get
			' A list with no macros is held as Nothing, and this returns 0 for it.
			If Not (Me.m_lista Is Nothing) Then
				Return Me.m_lista.Length
			Else
				Return 0
			End If
		End Get
	End Property

#End Region


#Region " Constructor "
	''' <summary>
	''' Constructor
	''' </summary>
	Public Sub New(ByVal pathXML As String, ByVal oldDecKey As String)
		Try
			Me.m_pathXML = pathXML
			Me.m_xmlDoc = New XmlDocument
			' The root has to exist before conversion, because SaveCurrentMacroInCryptoXML
			' appends each converted macro under m_xmlDoc.FirstChild.
			Dim rootNode As XmlElement = Me.m_xmlDoc.CreateElement("Macros")
			Me.m_xmlDoc.AppendChild(rootNode)

			' Before load the current macro list verify if one o both the old
			'method file data.dat and/or tb.dat exists. If yes update to the
			'new xml cript file.
			Dim macrDir As String = Me.m_pathXML.Substring(0, Me.m_pathXML.LastIndexOf("\"))
			' An existing list is loaded first, so that converted macros are added after its own.
			If System.IO.File.Exists(Me.m_pathXML) Then Me.m_lista = Me.LoadCollectionFromCryptoXML(Me.m_xmlDoc)
			' data.dat is converted before tb.dat, so its macros come before tb.dat's. The
			' old files are deleted only when conversion returns True; otherwise they stay for
			' the next run.
			If System.IO.File.Exists(macrDir & "\data.dat") Then
				'decrypt the data.dat in the xml file
				mySecurity.DecFile(oldDecKey, macrDir & "\data.dat", macrDir & "\data.xml", Crypter.CryptAlgorithms.Rijndael)
				'for each child node of the xml file parse and add a new macro to the list
				'and than add the new macro at the new crypto format
				If Me.CaricaOldMacros(macrDir & "\data.xml") Then
					System.IO.File.Delete(macrDir & "\data.dat")
					System.IO.File.Delete(macrDir & "\data.xml")
				End If
			End If
			If System.IO.File.Exists(macrDir & "\tb.dat") Then
				'decrypt the tb.dat in the xml file
				mySecurity.DecFile(oldDecKey, macrDir & "\tb.dat", macrDir & "\tb.xml", Crypter.CryptAlgorithms.Rijndael)
				'for each child node of the xml file parse and add a new macro to the list
				'and than add the new macro at the new crypto format
				If Me.CaricaOldMacros(macrDir & "\tb.xml") Then
					System.IO.File.Delete(macrDir & "\tb.dat")
					System.IO.File.Delete(macrDir & "\tb.xml")
				End If
			End If

			' If the macro cript file exists then load it and fill the m_lista object array.
			' At the same time this function decrypt the xml cript file in m_xmlDoc xml doc.
			' Else create and encript a blank xml file an then save this in new file.
			If System.IO.File.Exists(Me.m_pathXML) Then
				' After a conversion the encrypted file already exists, so this branch reloads
				' the converted macros from it.
				Me.m_lista = Me.LoadCollectionFromCryptoXML(Me.m_xmlDoc)
			Else
				' An empty Macros document is written so that the later decryptions in Remove
				' and Modify find a file.
				Dim encRes As Integer = Belleno.Cryptography.Utility.EncStringInFile(Me.m_xmlDoc.InnerXml, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
			End If

			' This runs after m_lista is loaded so that .mrec files still referenced survive.
			' When m_lista is Nothing, its Length throws inside RemoveOldFiles and nothing is
			' deleted.
			Me.RemoveOldFiles()
		Catch ex As Exception
			' Any failure is only logged, and the object keeps whatever state was reached.
			log.Error("#1# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
		End Try
	End Sub

	''' <summary>
	''' Destructor
	''' </summary>
	Public Sub Dispose()
		If Not (Me.m_lista Is Nothing) Then
			Me.m_lista = Nothing
		End If
		If Not (Me.m_xmlDoc Is Nothing) Then
			Me.m_xmlDoc = Nothing
		End If
	End Sub

#End Region


#Region " Public Methods "

	Public Sub Clear()
		Try
			Me.m_lista = Nothing
			Me.m_xmlDoc = Nothing
			Me.m_xmlDoc = New XmlDocument
			Dim rootNode As XmlElement = Me.m_xmlDoc.CreateElement("Macros")
			Me.m_xmlDoc.AppendChild(rootNode)
			' File.Delete does not throw when the file is missing.
			System.IO.File.Delete(Me.m_pathXML)
		Catch ex As Exception
			log.Error("#2# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
		End Try
	End Sub


	''' <summary>
	''' Function for the addition of a Macro in the array
	''' </summary>
	''' <param name="macro">Macro to add to the array.</param>
	Public Function Add(ByVal macro As CMacro) As Integer
		Try
			Me.m_currentMacro = macro
			If Me.AddCurrentMacroInLista() Then
				If Me.SaveCurrentMacroInCryptoXML() Then
					' If the list grows but the file write fails, Add returns 0 and the macro
					' stays in m_lista. Add returns -1 only when the array cannot be extended
					' or an exception is raised.
					Add = Me.NumeroMacro
				End If
			Else
				Add = -1
			End If
		Catch ex As Exception
			log.Error("#3# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
			Add = -1
		End Try
	End Function

	''' <summary>
	''' Function for check the presence of an element in the array.
	''' </summary>
	''' <param name="macroName">Name of the macro to check in the array.</param>
	Public Function IsPresent(ByVal macroName As String) As Boolean
		Try
			Dim found As Boolean = False
			Dim i As Integer = 0
			While (i < Me.NumeroMacro) And (found = False)
				' String.Equals is ordinal and case-sensitive; an empty list returns False.
				If Me.m_lista(i).MacroName.Equals(macroName) Then found = True
				i += 1
			End While
			Return found
		Catch ex As Exception
			log.Error("#4# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
			Return False
		End Try
	End Function

	''' <summary>
	''' Function foe the macro(macros) removing from the array
	''' </summary>
	''' <remarks>
	'''	IsToolbarMacro = True > the tb.xml file is modified
	''' IsToolbarMacro = False > the data.xml file is modified
	''' </remarks>
	''' <history>
	'''	10/11/2005	Added in removing function of the Toolbar macro in the tb.xml file the removing of the
	'''				value node relative to the name of the file to remove if the tag is empty after the
	'''				removing of all child nodes
	''' </history>
	Public Function Remove(ByVal TvNode As System.Windows.Forms.TreeNode, ByVal IsToolbarMacro As Boolean) As Integer
		Dim resUnitOp As Integer = 0
		Try
			Dim encRes As Integer
			Dim xmlStr As String = ""
			Dim xmlDoc As XmlDocument = New XmlDocument
			Dim tbDoc As XmlDocument = New XmlDocument
			Dim NodeList As XmlNodeList = Nothing

			If IsToolbarMacro Then
				'Decrypt original data.xml file und make the selected node delete (choose by index)
				encRes = Belleno.Cryptography.Utility.DecFileInString(xmlStr, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
				If encRes.Equals(0) Then
					xmlDoc.LoadXml(xmlStr)
				End If

				'Decrypt the tb.xml file for retreive the corrispondent file (with index) to delete
				Dim fileNameToDelete As String = MdlXmlManage.GetValueFromXmlTag("MacroFileName", "Value", xmlDoc, TvNode.Text)
				' Only the part after the last backslash of the stored MacroFileName is kept.
				' The recording is looked up in the macros subfolder of the startup folder,
				' under the folder named by main.mnkCertificato(""). It is decrypted with the
				' certificate key, not the list key.
				Dim currentMacroFile As String = System.Windows.Forms.Application.StartupPath & "\macros\" & main.mnkCertificato("") & "\" & fileNameToDelete.Substring(fileNameToDelete.LastIndexOf("\") + 1)
				encRes = Belleno.Cryptography.Utility.DecFileInString(xmlStr, currentMacroFile, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
				If encRes.Equals(0) Then
					tbDoc.LoadXml(xmlStr)
					encRes = MdlXmlManage.DelXmlNodeTb(TvNode.Text, tbDoc, "descr", False)
					If encRes.Equals(1) Then
						'Delete value node in data.xml file relative to the cancelled macro file
						'if there are no more file macro versions
						NodeList = tbDoc.GetElementsByTagName("ver")
						' With no "ver" nodes left the recording has no versions, so its entry
						' is removed from the list document and the tb file is not rewritten.
						If NodeList.Count = 0 Then
							encRes = MdlXmlManage.DelMacroFileTb(TvNode.Text, xmlDoc)
							If encRes.Equals(1) Then
								resUnitOp = 1
							Else
								resUnitOp = 0
								Throw New Exception("REMOVE TOOLBAR: Errore nella funzione DelMacroFileTb")
							End If
						End If

						'Delete xml node in data.xml file
						encRes = MdlXmlManage.DelXmlNode(TvNode.Text, xmlDoc, "Value", True)
						If encRes.Equals(1) Then
							resUnitOp = 1
						Else
							resUnitOp = 0
							Throw New Exception("REMOVE TOOLBAR: Errore nella funzione DelXmlNode")
						End If
					End If
				End If
				xmlStr = ""
				xmlStr = tbDoc.InnerXml

				'Encrypt the modified tb.xml file
				If (NodeList.Count > 0) Then
					encRes = Belleno.Cryptography.Utility.EncStringInFile(xmlStr, currentMacroFile, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
					If encRes.Equals(0) Then
						resUnitOp = 1
					Else
						resUnitOp = 0
						Throw New Exception("REMOVE TOOLBAR: Errore nella funzione EncStringInFile")
					End If
				End If

			Else ' process the macro to delete in the HyperBelleno macro list
				encRes = Belleno.Cryptography.Utility.DecFileInString(xmlStr, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
				If encRes.Equals(0) Then
					xmlDoc.LoadXml(xmlStr)
					encRes = MdlXmlManage.DelMacroFile(TvNode.Text, xmlDoc)
					If encRes.Equals(1) Then
						Dim res As Integer = MdlXmlManage.DelXmlNode(TvNode.Text, xmlDoc, "Value", True)
						If res.Equals(1) Then
							resUnitOp = 1
						Else
							resUnitOp = 0
							Throw New Exception("REMOVE BELLENO: Errore nella funzione DelXmlNode")
						End If
					Else
						resUnitOp = 0
						Throw New Exception("REMOVE BELLENO: Errore nella funzione DelMacroFile")
					End If
				Else
					' An unread list is not written back empty.
					Throw New Exception("REMOVE BELLENO: Errore nella funzione DecFileInString")
				End If
			End If

			'Encrypt new xml data document to the data.dat file 
			xmlStr = ""
			xmlStr = xmlDoc.InnerXml
			encRes = Belleno.Cryptography.Utility.EncStringInFile(xmlStr, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
			If encRes.Equals(0) Then
				' m_lista and m_xmlDoc, which Add writes, are rebuilt from the file just written.
				Me.m_lista = LoadCollectionFromCryptoXML(Me.m_xmlDoc)
				resUnitOp = 1
			Else
				resUnitOp = 0
				Throw New Exception("REMOVE GENERIC ENCRIPT: Errore nella funzione EncStringInFile")
			End If
		Catch ex As Exception
			log.Error("#5# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
		End Try
		' Returns 1 on success and 0 on any failure, including exceptions.
		Return resUnitOp
	End Function

	''' <summary>
	''' Function for the modification of a Macro in the array and in the cript xml file
	''' </summary>
	''' <param name="CurrMacro">Macro to be modified</param>
	''' <param name="NewMacro">Macro with the new name and notes</param>
	''' <returns>0 if there are errors; 1 otherwise.</returns>
	Public Function Modify(ByVal CurrMacro As CMacro, ByVal NewMacro As CMacro) As Integer
		Dim resUnitOp As Integer
		Dim xmlStr As String = ""
		Dim xmlDoc As XmlDocument = New XmlDocument
		Dim TagName As String = ""
		Dim tbManager As TBMacroFile
		Try
			If CurrMacro.IsToolBarMacro Then
				tbManager = New TBMacroFile(CurrMacro.FileName, "", "", "", 0)
				tbManager.Load()
				resUnitOp = tbManager.Modify(CurrMacro, NewMacro)
			End If

			resUnitOp = Belleno.Cryptography.Utility.DecFileInString(xmlStr, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
			If resUnitOp.Equals(0) Then
				xmlDoc.LoadXml(xmlStr)
				'the macro name is a node value the parent node at this value is the tag name
				MdlXmlManage.GetTagName(CurrMacro.MacroName, xmlDoc.DocumentElement, "Value", TagName)
				Dim NodeList As XmlNodeList = xmlDoc.GetElementsByTagName(TagName)
				For i As Integer = 0 To NodeList.Count - 1
					If NodeList.Item(i).Attributes("Value").Value = CurrMacro.MacroName Then
						NodeList.Item(i).Attributes("Value").Value = NewMacro.MacroName
						NodeList.Item(i).ParentNode("Notes").Attributes("Value").Value = NewMacro.Notes
						Exit For
					End If
				Next
				xmlStr = ""
				xmlStr = xmlDoc.InnerXml
				resUnitOp = Belleno.Cryptography.Utility.EncStringInFile(xmlStr, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
				If resUnitOp.Equals(0) Then
					' Returns 1 only when the write succeeds; a decryption failure or an
					' exception leaves the default 0. m_xmlDoc, which Add writes, is
					' reloaded with m_lista.
					Me.m_lista = LoadCollectionFromCryptoXML(Me.m_xmlDoc)
					Modify = 1
				Else
					Modify = 0
				End If
			End If
		Catch ex As Exception
			log.Error("#6# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
		End Try
	End Function

#End Region


#Region " Class Global Variable "

	''' <summary>
	''' Array of the macro objects
	''' </summary>
	Private m_lista() As CMacro
	Private m_pathXML As String
	Private m_currentMacro As CMacro
	Private m_xmlDoc As XmlDocument

#End Region


#Region " Private Method "

	''' <summary>
	''' Add the current macro object on type CMacro to the m_lista array
	''' </summary>
	''' <returns>True if successfully; false otherwise.</returns>
	Private Function AddCurrentMacroInLista() As Boolean
		Try
			If Not (Me.m_lista Is Nothing) Then
				Dim tmpLista(Me.NumeroMacro - 1) As CMacro
				' This assigns the old array reference and replaces the array just allocated,
				' so tmpLista keeps the old entries through the ReDim below.
				tmpLista = Me.m_lista
				' ReDim without Preserve makes a new array one slot longer, and NumeroMacro
				' reports the new length from here on. Example: with 3 macros this gives 4
				' slots, copies 0 to 2 and puts the new macro at 3.
				ReDim Me.m_lista(Me.NumeroMacro)
				For i As Integer = 0 To Me.NumeroMacro - 2
					Me.m_lista(i) = tmpLista(i)
				Next
				Me.m_lista(Me.NumeroMacro - 1) = Me.m_currentMacro
			Else
				' The empty state is Nothing, never a zero-length array.
				ReDim Me.m_lista(0)
				Me.m_lista(0) = Me.m_currentMacro
			End If
			Return True
		Catch ex As Exception
			log.Error("#7# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
			Return False
		End Try
	End Function

	''' <summary>
	''' Load the macro collection from the xml nodes of the cript xml file setted.
	''' </summary>
	''' <param name="xmlDoc">XMLDocument where is loaded the macro cript file.</param>
	''' <returns>CMacro() with all macros collected.</returns>
	Private Function LoadCollectionFromCryptoXML(ByRef xmlDoc As XmlDocument) As CMacro()
		Try
			Dim objHxEl As XmlElement
			Dim objHx As CMacro()
			Dim objTmp As CMacro
			Dim xmlStr As String = ""
			Dim encRes As Integer
			Dim i As Integer

			' The document passed in is not read. Its content is replaced by the file
			' decrypted from m_pathXML, minus the entries whose recording file is gone. A
			' decryption failure returns Nothing, which callers take as an empty list.
			encRes = Cryptography.Utility.DecFileInString(xmlStr, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
			If encRes.Equals(0) Then

				'Nodes control: check if the corresponding macro file still exists
				'if isModified variable is true a persisted action on file system is made
				'(the macro list in data.dat is updated)
				'(the corresponding DirectoryUI is updated)
				Dim isModified As Boolean = False
				xmlDoc.InnerXml = Me.RemoveNotExistentFileToXML(xmlStr, isModified)
				' Pruned entries are written back at once, so the encrypted file does not list
				' them again.
				If isModified Then
					encRes = Cryptography.Utility.EncStringInFile(xmlDoc.InnerXml, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
				End If

				' FirstChild has to be the Macros root; the InnerXml written by this class has
				' no XML declaration before it.
				If xmlDoc.FirstChild.HasChildNodes Then
					ReDim objHx(xmlDoc.FirstChild.ChildNodes.Count - 1)

					' Parse all the child nodes of the root node "Macros" and load from
					' the xml file every macro object in the own arraylist object.
					For i = 0 To xmlDoc.FirstChild.ChildNodes.Count - 1
						objHxEl = CType(xmlDoc.FirstChild.ChildNodes(i), XmlElement)

						objTmp = New CMacro
						' The element names read here must match those written in
						' SaveCurrentMacroInCryptoXML.
						objTmp.ApplicationName = CStr(xmls.XMLManage.GetValueNode(objHxEl, "ApplicationName"))

						'ALL problems for the toolbar macro lost of the isToolBarPage flag field
						'are resolved therefore is to remain in compatibility with macros recorded with
						'the previous version of the program and without the isToolBarPage field
						If objTmp.ApplicationName.ToLower.Equals("iexplorer") Then objTmp.IsToolBarMacro = True

						objTmp.FileName = CStr(xmls.XMLManage.GetValueNode(objHxEl, "FileName"))
						' A non-numeric value here or in the other CLng/CInt fields throws,
						' and the whole load returns Nothing.
						objTmp.FileSize = CLng(xmls.XMLManage.GetValueNode(objHxEl, "FileSize"))
						objTmp.FrameName = CStr(xmls.XMLManage.GetValueNode(objHxEl, "FrameName"))
						objTmp.FrameUrl = CStr(xmls.XMLManage.GetValueNode(objHxEl, "FrameUrl"))
						objTmp.IEToolbarSize = CLng(xmls.XMLManage.GetValueNode(objHxEl, "IEToolbarSize"))
						objTmp.MacroFileName = CStr(xmls.XMLManage.GetValueNode(objHxEl, "MacroFileName"))
						objTmp.MacroName = CStr(xmls.XMLManage.GetValueNode(objHxEl, "MacroName"))
						objTmp.MacroTime = CStr(xmls.XMLManage.GetValueNode(objHxEl, "MacroTime"))
						objTmp.MD5 = CStr(xmls.XMLManage.GetValueNode(objHxEl, "MD5"))
						objTmp.Notes = CStr(xmls.XMLManage.GetValueNode(objHxEl, "Notes"))
						objTmp.URL = CStr(xmls.XMLManage.GetValueNode(objHxEl, "URL"))
						objTmp.WindowCaption = CStr(xmls.XMLManage.GetValueNode(objHxEl, "WindowCaption"))
						objTmp.WindowsClassName = CStr(xmls.XMLManage.GetValueNode(objHxEl, "WindowsClassName"))
						objTmp.WindowStatus = CInt(xmls.XMLManage.GetValueNode(objHxEl, "WindowStatus"))
						objTmp.WindowXDim = CLng(xmls.XMLManage.GetValueNode(objHxEl, "WindowXDim"))
						objTmp.WindowXPosition = CLng(xmls.XMLManage.GetValueNode(objHxEl, "WindowXPosition"))
						objTmp.WindowYDim = CLng(xmls.XMLManage.GetValueNode(objHxEl, "WindowYDim"))
						objTmp.WindowYPosition = CLng(xmls.XMLManage.GetValueNode(objHxEl, "WindowYPosition"))

						'Add object Macro to array
						objHx(i) = objTmp
						objTmp = Nothing
					Next
					LoadCollectionFromCryptoXML = objHx
				Else
					LoadCollectionFromCryptoXML = Nothing
				End If
			Else
				LoadCollectionFromCryptoXML = Nothing
			End If
		Catch ex As Exception
			log.Error("#8# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
			LoadCollectionFromCryptoXML = Nothing
		End Try
	End Function

	Private Function SaveCurrentMacroInCryptoXML() As Boolean
		Try
			' The node goes into the in-memory m_xmlDoc and the whole file is rewritten from
			' it, so the file mirrors m_xmlDoc rather than what is on disk. If encryption
			' fails, the node stays in m_xmlDoc and False is returned.
			Dim macroRoot As XmlElement = CType(m_xmlDoc.FirstChild, XmlElement)
			Dim macroNode As XmlElement
			macroNode = m_xmlDoc.CreateElement("Macro")
			macroRoot.AppendChild(macroNode)

			Call xmls.XMLManage.AddNewNode(macroNode, "ApplicationName", Me.m_currentMacro.ApplicationName)
			Call xmls.XMLManage.AddNewNode(macroNode, "FileName", Me.m_currentMacro.FileName)
			Call xmls.XMLManage.AddNewNode(macroNode, "FileSize", Me.m_currentMacro.FileSize)
			Call xmls.XMLManage.AddNewNode(macroNode, "FrameName", Me.m_currentMacro.FrameName)
			Call xmls.XMLManage.AddNewNode(macroNode, "FrameUrl", Me.m_currentMacro.FrameUrl)
			Call xmls.XMLManage.AddNewNode(macroNode, "IEToolbarSize", Me.m_currentMacro.IEToolbarSize)
			Call xmls.XMLManage.AddNewNode(macroNode, "MacroFileName", Me.m_currentMacro.MacroFileName)
			Call xmls.XMLManage.AddNewNode(macroNode, "MacroName", Me.m_currentMacro.MacroName)
			Call xmls.XMLManage.AddNewNode(macroNode, "MacroTime", Me.m_currentMacro.MacroTime)
			Call xmls.XMLManage.AddNewNode(macroNode, "MD5", Me.m_currentMacro.MD5)
			Call xmls.XMLManage.AddNewNode(macroNode, "Notes", Me.m_currentMacro.Notes)
			Call xmls.XMLManage.AddNewNode(macroNode, "URL", Me.m_currentMacro.URL)
			Call xmls.XMLManage.AddNewNode(macroNode, "WindowCaption", Me.m_currentMacro.WindowCaption)
			Call xmls.XMLManage.AddNewNode(macroNode, "WindowsClassName", Me.m_currentMacro.WindowsClassName)
			Call xmls.XMLManage.AddNewNode(macroNode, "WindowStatus", Me.m_currentMacro.WindowStatus)
			Call xmls.XMLManage.AddNewNode(macroNode, "WindowXDim", Me.m_currentMacro.WindowXDim)
			Call xmls.XMLManage.AddNewNode(macroNode, "WindowXPosition", Me.m_currentMacro.WindowXPosition)
			Call xmls.XMLManage.AddNewNode(macroNode, "WindowYDim", Me.m_currentMacro.WindowYDim)
			Call xmls.XMLManage.AddNewNode(macroNode, "WindowYPosition", Me.m_currentMacro.WindowYPosition)

			Dim xmlDocStr As String = Me.m_xmlDoc.InnerXml
			Dim encRes As Integer = Cryptography.Utility.EncStringInFile(xmlDocStr, Me.m_pathXML, "YOUR_MACRO_ENCRYPTION_KEY")
			If encRes.Equals(0) Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			log.Error("#9# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
			Return False
		End Try
	End Function

	''' <summary>
	''' Parse the old macro file structure and add new macro in the list for each old macro parsed and
	''' updating the CrypDataStruct.
	''' </summary>
	''' <param name="pathFile">Complete path of the xml file.</param>
	''' <returns>True if all works; false otherwise</returns>
	''' <remarks>
	''' Old structure of the tb.xml (toolbar macro file):
	''' 
	''' 	MACROS
	''' 			MACRO
	''' 					APPNAME
	''' 					MACROFILENAME
	''' 					MACRONAME
	'''					MACROTIME
	'''					NOTES
	'''					URL
	'''					WINDOWCAPTION
	'''					WINDOWCLASSNAME
	'''					WINDOWSTATUS
	'''					WINDOWXDIM
	'''					WINDOWXPOSITION
	'''					WINDOWYDIM
	'''					WINDOWYPOSITION# 
	'''				
	''' Old structure of the data.xml (main macro file):
	''' 	
	'''	MACROS
	''' 		MACRO
	''' 				APPNAME
	''' 				FILENAME
	''' 				FILESIZE
	''' 				FRAMENAME
	''' 				FRAMEURL
	''' 				IETOOLBARSIZE
	'''				MACROFILENAME
	''' 				MACRONAME
	'''				MACROTIME
	'''				MD5
	'''				NOTES
	'''				URL
	'''				WINDOWCAPTION
	'''				WINDOWCLASSNAME
	'''				WINDOWSTATUS
	'''				WINDOWXDIM
	'''				WINDOWXPOSITION
	'''				WINDOWYDIM
	'''				WINDOWYPOSITION
	''' </remarks>
	Private Function CaricaOldMacros(ByVal pathFile As String) As Boolean
		Try
			Dim xmlDoc As XmlDocument = New XmlDocument
			xmlDoc.Load(pathFile)
			' ChildNodes(0) is taken as the XML declaration, so the root is expected at index
			' 1, and the loop below starts at the root's second child. With fewer nodes
			' nothing is converted and True is still returned, so the caller deletes the old
			' files.
			If xmlDoc.ChildNodes.Count > 1 Then
				Dim rootElm As XmlElement = xmlDoc.ChildNodes(1)
				If rootElm.ChildNodes.Count > 1 Then
					Dim i As Integer
					Dim macroEle As XmlElement
					Dim newMacro As CMacro
					Dim macroFileName As String
					Dim macroExt As String
					For i = 1 To rootElm.ChildNodes.Count - 1
						macroEle = rootElm.ChildNodes(i)
						newMacro = New CMacro
						' Old tag names differ from the new ones (AppName, FrameURL,
						' WindowClassName), and the lookup is case-sensitive. The old tb.xml
						' has no FileSize, FrameName, FrameURL, IEToolbarSize or MD5, so those
						' keep the CMacro defaults when missing. Another missing element
						' throws and False is returned, but the macros converted before it
						' are already saved in the new file.
						newMacro.ApplicationName = macroEle.GetElementsByTagName("AppName")(0).InnerText
						If macroEle.GetElementsByTagName("FileSize").Count > 0 Then newMacro.FileSize = CLng(macroEle.GetElementsByTagName("FileSize")(0).InnerText)
						If macroEle.GetElementsByTagName("FrameName").Count > 0 Then newMacro.FrameName = macroEle.GetElementsByTagName("FrameName")(0).InnerText
						If macroEle.GetElementsByTagName("FrameURL").Count > 0 Then newMacro.FrameUrl = macroEle.GetElementsByTagName("FrameURL")(0).InnerText
						If macroEle.GetElementsByTagName("IEToolbarSize").Count > 0 Then newMacro.IEToolbarSize = CLng(macroEle.GetElementsByTagName("IEToolbarSize")(0).InnerText)

						'Get the original file name 
						'Input: .mnk file
						'Output: .mnk file in regcase old file ext > double file in new cript format > macro list
						'Output: .rec file > single .mrec file for compatibilty with old version > macro list
						macroFileName = macroEle.GetElementsByTagName("MacroFileName")(0).InnerText
						' A name with no dot makes LastIndexOf return -1 and Substring throw.
						' Example: "a.rec" becomes "a.mrec" and takes FileName from its own
						' element, while "a.mnk" becomes "a.mmnk" for both fields. Any other
						' extension leaves FileName unset and the name as it is.
						macroExt = macroFileName.Substring(macroFileName.LastIndexOf("."), macroFileName.Length - macroFileName.LastIndexOf("."))
						Select Case macroExt.ToLower
							Case ".rec"
								newMacro.FileName = macroEle.GetElementsByTagName("FileName")(0).InnerText
								macroFileName = macroFileName.Substring(0, macroFileName.LastIndexOf(".")) & ".mrec"
							Case ".mnk"
								newMacro.FileName = macroFileName.Substring(0, macroFileName.LastIndexOf(".")) & ".mmnk"
								macroFileName = macroFileName.Substring(0, macroFileName.LastIndexOf(".")) & ".mmnk"
						End Select

						newMacro.MacroFileName = macroFileName
						newMacro.MacroName = macroEle.GetElementsByTagName("MacroName")(0).InnerText
						newMacro.MacroTime = macroEle.GetElementsByTagName("MacroTime")(0).InnerText
						If macroEle.GetElementsByTagName("MD5").Count > 0 Then newMacro.MD5 = macroEle.GetElementsByTagName("MD5")(0).InnerText
						newMacro.Notes = macroEle.GetElementsByTagName("Notes")(0).InnerText
						newMacro.URL = macroEle.GetElementsByTagName("URL")(0).InnerText
						newMacro.WindowCaption = macroEle.GetElementsByTagName("WindowCaption")(0).InnerText
						newMacro.WindowsClassName = macroEle.GetElementsByTagName("WindowClassName")(0).InnerText
						newMacro.WindowStatus = CInt(macroEle.GetElementsByTagName("WindowStatus")(0).InnerText)
						newMacro.WindowXDim = CLng(macroEle.GetElementsByTagName("WindowXDim")(0).InnerText)
						newMacro.WindowXPosition = CLng(macroEle.GetElementsByTagName("WindowXPosition")(0).InnerText)
						newMacro.WindowYDim = CLng(macroEle.GetElementsByTagName("WindowYDim")(0).InnerText)
						newMacro.WindowYPosition = CLng(macroEle.GetElementsByTagName("WindowYPosition")(0).InnerText)

						'Add new macro to the macro list and to the new cript xml file
						Me.m_currentMacro = newMacro
						Me.AddCurrentMacroInLista()
						' A macro not written to the new file keeps the old files for the next run.
						If Not Me.SaveCurrentMacroInCryptoXML() Then Return False
						newMacro = Nothing
					Next
				End If
			End If
			Return True
		Catch ex As Exception
			log.Error("#10# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
			Return False
		End Try
	End Function

	''' <summary>
	''' Observes which macro files (with MRec extension) do not correspond to anything
	''' in the macro list and delete them from file system
	''' </summary>
	Private Sub RemoveOldFiles()
		Try
			Dim mainDirInfo As DirectoryInfo = New DirectoryInfo(Me.m_pathXML.Substring(0, Me.m_pathXML.LastIndexOf("\")))
			For Each currentFile As FileInfo In mainDirInfo.GetFiles
				If currentFile.Extension.ToLower.Equals(".mrec") Then
					Dim exist As Boolean = False
					Dim i As Integer = 0
					' Only .mrec files in the folder of m_pathXML are considered, and names
					' are compared exactly and case-sensitively against MacroFileName.
					While (exist = False) AndAlso (i < Me.m_lista.Length)
						If currentFile.Name.Equals(Me.m_lista(i).MacroFileName) Then
							exist = True
						End If
						i += 1
					End While
					If Not exist Then
						System.IO.File.Delete(currentFile.FullName)
					End If
				End If
			Next
		Catch ex As Exception
			log.Error("#11# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
		End Try
	End Sub



	''' <summary>
	''' Delete from 'data.xml' file the nodes with macro file names not existent in file system
	''' </summary>
	''' <param name="innerXML">XML string to control</param>
	Private Function RemoveNotExistentFileToXML(ByVal innerXML As String, ByRef isModified As Boolean) As String
		' On an exception the last assigned value is returned, which is the input unchanged if
		' nothing was removed yet.
		RemoveNotExistentFileToXML = innerXML
		isModified = False
		Try
			Dim xmlDoc As XmlDocument = New XmlDocument
			xmlDoc.InnerXml = innerXML
			If xmlDoc.FirstChild.HasChildNodes Then
				Dim i As Integer = 0
				Dim objHxEl As XmlElement
				Dim objhxVal As String
				Dim slashPos As Integer
				While (Not isModified) AndAlso (i < xmlDoc.FirstChild.ChildNodes.Count)
					objHxEl = CType(xmlDoc.FirstChild.ChildNodes(i), XmlElement)
					objhxVal = CStr(xmls.XMLManage.GetValueNode(objHxEl, "MacroFileName"))
					slashPos = objhxVal.LastIndexOf("\")
					If slashPos > -1 Then objhxVal = objhxVal.Substring(slashPos + 1, objhxVal.Length - slashPos - 1)
					' main.macroFilePath is joined to the bare file name with no separator, so
					' it has to end with a backslash. Only the name after the last backslash
					' is checked, whatever directory was stored.
					If Not File.Exists(main.macroFilePath + objhxVal) Then
						xmlDoc.FirstChild.RemoveChild(objHxEl)
						' The recursive call prunes every later node of the shortened document
						' and resets isModified through ByRef. Setting it True afterwards ends
						' this loop, whose index no longer fits the shrunk list. Example: with
						' A missing, B present and C missing, two nested calls give back only
						' B.
						RemoveNotExistentFileToXML = RemoveNotExistentFileToXML(xmlDoc.InnerXml, isModified)
						isModified = True
					End If
					i += 1
				End While
			End If
		Catch ex As Exception
			log.Error("#12# Catturata eccezione: " + ex.Message + ControlChars.CrLf + "Sorgente eccezione: " + ex.StackTrace)
		End Try
	End Function
#End Region


End Class
