Imports System.Xml
Imports log4net
Imports mshtml

Public Class AutoFiller

	Private ReadOnly log As ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

	Private fileName As String
	Private htc As HTMLDocumentClass
	Public Autofilled As Boolean

	Private xFile As New System.Xml.XmlDocument
	Private MFile As TBMacroFile
	Private AutoSubmitAllowed As Boolean
	Public ReadOnly Property CanAutoFill() As Boolean
		Get
			' This is the same condition Fill checks: exactly one form with exactly one
			' version.
			If MFile.Forms.Length = 1 Then
				If MFile.Forms(0).VersionCount = 1 Then
					Return True
				Else
					Return False
				End If

			Else
				Return False

			End If

		End Get

	End Property

	Public Sub New(ByVal strFileName As String, ByVal htmlPage As HTMLDocumentClass)

		fileName = strFileName
		htc = htmlPage
		If fileName <> "" Then
			' With an empty file name MFile stays Nothing, so CanAutoFill and Fill need a
			' non-empty name.
			MFile = New TBMacroFile(fileName, "", "", "", 0)
			xFile = MFile.Load
		End If
		Autofilled = False
		AutoSubmitAllowed = True

	End Sub

	Public Function Fill(ByRef formHandle As HTMLFormElement, Optional ByVal AllowAutoSubmit As Boolean = True, Optional ByVal force As Short = 0) As Boolean

		AutoSubmitAllowed = AllowAutoSubmit

		If MFile.Forms.Length = 1 Then
			If MFile.Forms(0).VersionCount = 1 Then
				Return FillFormSelected(MFile.Forms(0).formdescription, GetVersionDesc(), formHandle, force)

			End If

		End If

	End Function

	Public Function FillFormSelected(ByVal descrizione As String, ByVal versione As String, ByRef formHandle As HTMLFormElement, Optional ByVal forced As Short = 0, Optional ByVal AskPIN As Short = 1) As Boolean

		'We get all the input nodes whose form matches the one the user is currently filling.
		'Afterwards we pass these nodes to the FillInputs function

		Dim myPinResult As Integer

		If AskPIN = 1 Then
			myPinResult = main.myCPin.CheckPin(descrizione)
		Else
			myPinResult = -999 'skip pin
		End If

		' -999 means the PIN check was skipped and is handled like a passed check.
		If myPinResult = 0 Or myPinResult = -999 Then

			Try

				Dim myFormName As String = ""
				Dim ThisForm As XmlElement
				Dim ThisVersion As XmlElement
				Dim EntryNodes As XmlNodeList = Nothing
				Dim CanSubmit As Boolean = False

				For Each ThisForm In xFile.GetElementsByTagName("form")
					' If several forms share this descr, the last one sets the name and
					' entries, and any one with autofill="1" enables submit.
					If ThisForm.GetAttribute("descr") = descrizione Then
						myFormName = ThisForm.GetAttribute("name")
						If ThisForm.GetAttribute("autofill") = "1" Then
							CanSubmit = True
						End If

						'qui in realta' prendiamo tutti gli elementi xml VER, anche se e' solo uno...
						For Each ThisVersion In ThisForm.GetElementsByTagName("ver")
							If ThisVersion.GetAttribute("descr") = versione Then
								' If no version matches, EntryNodes stays Nothing and the For
								' Each in FillInputs throws, so the call returns False. If
								' several match, the last one wins.
								EntryNodes = ThisVersion.ChildNodes
							End If
						Next
					End If

				Next

				Dim formscollection As HTMLDocumentClass
				formscollection = New HTMLDocumentClass '(su win7 dava errore su cast, quindi facciamo cosi')
				formscollection = htc

				Dim formcounter As Integer = 0

				Dim myUtil As TBUtility = New TBUtility
				For Each frm As IHTMLElement In formscollection.forms
					formcounter = formcounter + 1

					' With forced = 1 every form on the page is filled, whatever its name.
					' formcounter is the 1-based position of the form in page order and is
					' passed to GenerateFormName.
					If myUtil.GenerateFormName(frm, formcounter, htc, Nothing) = myFormName Or forced = 1 Then
						'ipotizziamo di aver trovato LA form da riempire.                                

						If FillInputs(frm, EntryNodes, forced) = 0 Then
							Autofilled = True
						End If

						If CanSubmit And AutoSubmitAllowed Then
							' formHandle is set only when submit is allowed. If several forms
							' match, the last one is kept.
							formHandle = frm
						End If
					End If

				Next

				If formcounter = 0 Then
					FillFormSelected = False

				Else
					' This is True whenever the page has at least one form and the macro form
					' has autofill="1", even if no page form matched the saved name.
					FillFormSelected = CanSubmit

				End If

			Catch ex As Exception
				log.Debug("#FillFormSelected# : " & ex.ToString())
				Return False
			End Try
		ElseIf myPinResult = -2 Then
			Autofilled = True
		ElseIf myPinResult = -100 Then
			main.CloseMnk(-100)
		End If

	End Function

	''' <summary>
	''' Returns 0 only if a password value was written. Text, checkbox, radio and select entries
	''' leave the result at -1, so Autofilled depends on a password being set.
	''' </summary>
	Private Function FillInputs(ByVal destination As IHTMLElement, ByVal inputs As XmlNodeList, ByVal forced As Short) As Integer
		'1st param: form or other HTML element in which to search for inputs to auto-fill
		'2nd param: a list of matching input elements stored in the XML


		Dim result As Integer = -1

		Dim EntryNode As XmlNode
		Dim InType As String

		Dim searchTag As String
		Dim el As IHTMLElement
		Dim EntryName As String

		Dim thisTag As XmlElement

		Dim els As IHTMLElementCollection
		Dim el2 As IHTMLElement
		Dim thisOpt As XmlElement
		Dim theseOpts As XmlNodeList

		For Each EntryNode In inputs

			' ItemOf is the attribute by name; Item(...) is XmlNamedNodeMap's Item(index).
			InType = EntryNode.Attributes.ItemOf("type").InnerText

			'come DOMmy, cerchiamo tipo 'select' che contengono tutte le option simili:

			If EntryNode.Name = "registrationdate" Then

			Else
				' Select entries are looked up by the "select" tag. Other entries use their
				' XML element name as the HTML tag.
				If InType = "select-one" Or InType = "select-multiple" Then
					searchTag = "select"
				Else
					searchTag = EntryNode.Name
				End If


				For Each el In destination.getElementsByTagName(searchTag)
					'Here's the loop cycling over the form elements
					'related to the one the user is trying to auto-fill

					If el.tagName.ToLower = "input" Then

						EntryName = EntryNode.Attributes.ItemOf("name").InnerText

						Select Case InType
						Case "checkbox"
							If el.getAttribute("NAME", 0) = EntryNode.Attributes.ItemOf("name").InnerText Then
								' The XML text must convert to Boolean. Any other text throws,
								' and FillFormSelected then logs it and returns False.
								el.setAttribute("checked", CType(EntryNode.InnerText, Boolean))
							End If


						Case "radio"
							If el.getAttribute("NAME", 0) = EntryNode.Attributes.ItemOf("name").InnerText Then
								For Each thisTag In EntryNode.ChildNodes
									If el.getAttribute("value", 0) = thisTag.Attributes.ItemOf("value").InnerText Then
										el.setAttribute("checked", CType(thisTag.InnerText, Boolean))
									End If
								Next
							End If

						' A Case with no body does not fall through, so hidden inputs are left
						' untouched.
						Case "hidden"
						Case "password"
							If forced = 0 Then
								If el.getAttribute("NAME", 0) = EntryNode.Attributes.ItemOf("name").InnerText Then
									el.setAttribute("value", EntryNode.InnerText)
									result = 0
								End If
							Else
								' In forced mode inputs are matched by type, not by name.
								' Every password input in the form gets this value, and a
								' later entry of the same type overwrites an earlier one.
								If el.getAttribute("type", 0) = InType Then
									el.setAttribute("value", EntryNode.InnerText)
									result = 0
								End If
							End If

						Case "text"
							If forced = 0 Then
								'Here's the code handling text inputs
								If el.getAttribute("NAME", 0) = EntryNode.Attributes.ItemOf("name").InnerText Then
									el.setAttribute("value", EntryNode.InnerText)
								End If
							Else
								'Here's the code handling text inputs when the user wants to force the autofill despite
								'the two names (i.e. the current one and the one saved in the macro) don't match
								If el.getAttribute("type", 0) = InType Then
									el.setAttribute("value", EntryNode.InnerText)
								End If
							End If

						Case "submit", "image"
						Case Else


						End Select

					ElseIf el.tagName.ToLower = "select" Then

						If el.getAttribute("NAME", 0) = EntryNode.Attributes.ItemOf("name").InnerText Then
							'tipo : <select name="choice"  multiple> <option value="1">

							'in realta', quando siamo nell'ambito del tag select, entrynode e' il generico tag "choice" che contiene tag "option".

							If InType = "select-multiple" Then
								el.setAttribute("multiple", True)
							End If

							els = el.children

							theseOpts = EntryNode.ChildNodes

							For Each el2 In els
								For Each thisOpt In theseOpts
									' Options without a value in the page or without
									' attributes in the XML are skipped.
									If (Not IsNothing(el2.getAttribute("value", 0))) And thisOpt.Attributes.Count > 0 Then
										If el2.getAttribute("value", 0) = thisOpt.Attributes.ItemOf("value").InnerText Then
											el2.setAttribute("selected", CType(thisOpt.InnerText, Boolean))
										End If
									End If
								Next
							Next

						End If
					End If
				Next
			End If

		Next

		Return result
	End Function

	Private Function GetVersionDesc() As String

		'Just returns the first version.
		'TBMacro has got versions management, but we'll never use them here.
		Dim vDesc As String = ""

		Dim ThisForm As XmlElement
		Dim ThisVersion As XmlElement

		For Each ThisForm In xFile.GetElementsByTagName("form")
			For Each ThisVersion In ThisForm.GetElementsByTagName("ver")
				vDesc = ThisVersion.GetAttribute("descr")
				Return vDesc
			Next
		Next

		Return vDesc

	End Function

End Class
