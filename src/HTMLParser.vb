Imports mshtml

''' <summary>
''' Reads the forms of a page into a DataSet: one DataTable per form (TableName = the form's name
''' from TBUtility.GenerateFormName, as AutoFiller matches it) with a row per named field and the
''' columns name, type, value, subvalue (the layout TBMacroFile saves). Text-like fields keep their
''' value; checkbox and radio keep their state (True/False) in value and their own value in
''' subvalue; a select keeps the value of its selected option.
''' </summary>
Public Class HTMLParser

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_doc As HTMLDocumentClass

    ''' <summary>The forms of the page, after parseDocument.</summary>
    Public dsPage As DataSet
    ''' <summary>
    ''' Name of the form being submitted: the first one whose password field holds a value; ""
    ''' when no password has been typed.
    ''' </summary>
    Public FormInSubmit As String = ""

    Public Sub New(ByVal doc As HTMLDocumentClass)
        m_doc = doc
        dsPage = New DataSet("page")
    End Sub

    Public Sub parseDocument()
        dsPage = New DataSet("page")
        FormInSubmit = ""
        Try
            Dim tb As New TBUtility
            Dim formCounter As Integer = 0
            For Each form As IHTMLElement In m_doc.forms
                formCounter += 1
                Dim nome As String = tb.GenerateFormName(form, formCounter, m_doc, Nothing)
                ' Two forms with the same name: the second gets its position appended
                If dsPage.Tables.Contains(nome) Then nome = tb.GenerateFormName(form, formCounter, m_doc, "_" & formCounter.ToString)

                Dim dt As DataTable = dsPage.Tables.Add(nome)
                dt.Columns.Add("name")
                dt.Columns.Add("type")
                dt.Columns.Add("value")
                dt.Columns.Add("subvalue")

                For Each el As IHTMLElement In form.getElementsByTagName("*")
                    AddField(dt, el)
                Next

                If FormInSubmit = "" Then
                    For Each riga As DataRow In dt.Rows
                        If CStr(riga("type")) = "password" AndAlso CStr(riga("value")) <> "" Then
                            FormInSubmit = nome
                            Exit For
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub AddField(ByVal dt As DataTable, ByVal el As IHTMLElement)
        Dim tag As String = el.tagName.ToLower
        If tag <> "input" AndAlso tag <> "select" AndAlso tag <> "textarea" Then Exit Sub

        Dim nome As String = TBUtility.Testo(el.getAttribute("name", 0))
        Dim tipo As String = TBUtility.Testo(el.getAttribute("type", 0)).ToLower
        ' Unnamed fields are not posted; an unnamed submit button is kept, for AutoSubmitEnable
        If nome = "" AndAlso tipo <> "submit" AndAlso tipo <> "image" Then Exit Sub

        Select Case tipo
            Case "checkbox", "radio"
                dt.Rows.Add(nome, tipo, CBool(el.getAttribute("checked", 0)).ToString, TBUtility.Testo(el.getAttribute("value", 0)))
            Case "button", "reset", "file"
            Case Else
                dt.Rows.Add(nome, tipo, TBUtility.Testo(el.getAttribute("value", 0)), "")
        End Select
    End Sub

End Class
