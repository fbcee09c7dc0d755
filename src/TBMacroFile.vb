Imports System.Xml
Imports System.Web

''' <summary>
''' Il file dei form di un sito per lo Smart Panel di Internet Explorer: "&lt;dominio&gt;.xml.mmnk"
''' nella cartella delle macro dell'utente, cifrato come gli altri file .mmnk con
''' mnkCertificato.EncryptedKey(myCPin.PIN) (la chiave che RecryptMacros e CBackupRestore usano per
''' questi file).
''' </summary>
''' <remarks>
''' Struttura del file (quella che leggono AutoFiller, frmController e CMacroCollection.Remove):
''' <code>
''' &lt;site url="http://www.sito.it/login.php"&gt;
'''   &lt;form name="[nome del form]" descr="[nome del sito]" autofill="[0..3]"&gt;
'''     &lt;ver descr="[descrizione]"&gt;
'''       &lt;registrationdate type="date"&gt;2009-03-25 22:09:50&lt;/registrationdate&gt;
'''       &lt;input name="user" type="text" subvalue=""&gt;mario&lt;/input&gt;
'''       &lt;input name="pass" type="password" subvalue=""&gt;segreto&lt;/input&gt;
'''       &lt;input name="ricorda" type="checkbox" subvalue="1"&gt;True&lt;/input&gt;
'''       &lt;input name="lingua" type="radio" subvalue="it"&gt;&lt;option value="it"&gt;True&lt;/option&gt;&lt;/input&gt;
'''       &lt;select name="dominio" type="select-one" subvalue=""&gt;&lt;option value="tin.it"&gt;True&lt;/option&gt;&lt;/select&gt;
'''     &lt;/ver&gt;
'''   &lt;/form&gt;
''' &lt;/site&gt;
''' </code>
''' Ogni riga della DataTable del form (HTMLParser.dsPage: TableName = nome del form) diventa un
''' elemento della versione; ogni colonna diversa da "value" ne diventa un attributo, "value" il
''' contenuto. Il nome macro in main.macros è "descr del form · descr della versione".
''' </remarks>
Public Class TBMacroFile

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Un form del file, come lo leggono i chiamanti di Forms.
    ''' </summary>
    Public Class FormItem
        ' Nome del form nella pagina (TableName della DataTable salvata)
        Public formname As String = ""
        ' Nome del sito dato dall'utente (attributo descr del form)
        Public formdescription As String = ""
        ' 0 non definito, 1 accesso automatico, 2 senza accesso automatico, 3 non supportato
        Public FormAutoFillValue As Integer = 0
        ' Numero di versioni (credenziali) salvate per il form
        Public VersionCount As Integer = 0
    End Class

#Region " Variabili "
    Private m_fileName As String
    Private m_url As String
    Private m_macroName As String
    Private m_description As String
    Private m_autoFill As Integer
    Private m_doc As XmlDocument
    Private m_forms As FormItem()
#End Region

#Region " Costruttore "
    ''' <param name="fileName">Percorso completo del file .xml.mmnk del sito</param>
    ''' <param name="url">Url della pagina (senza query string), per un file nuovo</param>
    ''' <param name="macroName">Descrizione della versione da salvare</param>
    ''' <param name="description">Nome del sito, descrizione di un form nuovo</param>
    ''' <param name="autoFill">Valore autofill di un form nuovo</param>
    Public Sub New(ByVal fileName As String, ByVal url As String, ByVal macroName As String, ByVal description As String, ByVal autoFill As Integer)
        m_fileName = fileName
        m_url = url
        m_macroName = macroName
        m_description = description
        m_autoFill = autoFill
        m_doc = Nothing
        m_forms = Nothing
    End Sub
#End Region

#Region " Metodi pubblici "

    ''' <summary>
    ''' I form del documento caricato da Load (lo carica se non è stato fatto). Mai Nothing: un
    ''' file che manca o non si decifra dà un array vuoto.
    ''' </summary>
    Public Function Forms() As FormItem()
        If m_forms Is Nothing Then Me.Load()
        Return m_forms
    End Function

    ''' <summary>
    ''' Decifra e carica il file. Ritorna Nothing se il file non c'è o non si decifra.
    ''' </summary>
    Public Function Load() As XmlDocument
        m_doc = Nothing
        m_forms = New FormItem() {}
        Try
            If System.IO.File.Exists(m_fileName) Then
                Dim xmlStr As String = ""
                If Cryptography.Utility.DecFileInString(xmlStr, m_fileName, Chiave()).Equals(0) Then
                    Dim doc As New XmlDocument
                    doc.LoadXml(xmlStr)
                    m_doc = doc
                    CaricaForms()
                Else
                    log.Error("Load: impossibile decifrare " & m_fileName)
                End If
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            m_doc = Nothing
            m_forms = New FormItem() {}
        End Try
        Return m_doc
    End Function

    ''' <summary>
    ''' True se il file del sito esiste già.
    ''' </summary>
    Public Function esiste() As Boolean
        Return System.IO.File.Exists(m_fileName)
    End Function

    ''' <summary>
    ''' Crea il file del sito con il form di dataToSave e una versione. Se il file esiste e
    ''' sovrascrivi è False, i dati sono aggiunti come fa Update.
    ''' </summary>
    Public Sub SaveNew(ByVal dataToSave As DataTable, ByVal sovrascrivi As Boolean)
        Try
            If Me.esiste() AndAlso Not sovrascrivi Then
                Me.Update(dataToSave, False)
                Exit Sub
            End If

            Dim doc As New XmlDocument
            Dim root As XmlElement = doc.CreateElement("site")
            root.SetAttribute("url", Testo(m_url))
            doc.AppendChild(root)
            root.AppendChild(CreaForm(doc, dataToSave))

            m_doc = doc
            If Salva() Then CaricaForms()
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Aggiunge al file il form di dataToSave (se non c'è) o una sua nuova versione. Con
    ''' sovrascrivi a True una versione con la stessa descrizione è sostituita invece che affiancata.
    ''' </summary>
    Public Sub Update(ByVal dataToSave As DataTable, ByVal sovrascrivi As Boolean)
        Try
            If Not Me.esiste() Then
                Me.SaveNew(dataToSave, sovrascrivi)
                Exit Sub
            End If

            ' Un file che non si decifra non viene riscritto, per non perderne il contenuto.
            If Me.Load() Is Nothing OrElse m_doc.DocumentElement Is Nothing Then
                log.Error("Update: file non leggibile " & m_fileName)
                Exit Sub
            End If

            Dim root As XmlElement = m_doc.DocumentElement
            If root.GetAttribute("url") = "" AndAlso Testo(m_url) <> "" Then root.SetAttribute("url", m_url)

            Dim formEl As XmlElement = CercaForm(dataToSave.TableName)
            If formEl Is Nothing Then
                root.AppendChild(CreaForm(m_doc, dataToSave))
            Else
                Dim nuova As XmlElement = CreaVersione(m_doc, dataToSave)
                Dim esistente As XmlElement = Nothing
                If sovrascrivi Then
                    For Each verEl As XmlElement In formEl.GetElementsByTagName("ver")
                        If verEl.GetAttribute("descr") = Testo(m_macroName) Then
                            esistente = verEl
                            Exit For
                        End If
                    Next
                End If
                If esistente Is Nothing Then
                    formEl.AppendChild(nuova)
                Else
                    formEl.ReplaceChild(nuova, esistente)
                End If
            End If

            If Salva() Then CaricaForms()
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rinomina la versione della macro CurrMacro con il nome di NewMacro (nomi "sito · versione").
    ''' Anche il nome del sito cambia se il form ha solo quella versione.
    ''' </summary>
    ''' <returns>1 se il file è stato riscritto; 0 altrimenti.</returns>
    Public Function Modify(ByVal CurrMacro As CMacro, ByVal NewMacro As CMacro) As Integer
        Try
            If m_doc Is Nothing Then Me.Load()
            If m_doc Is Nothing Then Return 0

            Dim vecchioSito As String = ""
            Dim vecchiaVer As String = ""
            Dim nuovoSito As String = ""
            Dim nuovaVer As String = ""
            DividiNome(CurrMacro.MacroName, vecchioSito, vecchiaVer)
            DividiNome(NewMacro.MacroName, nuovoSito, nuovaVer)

            Dim verEl As XmlElement = CercaVersione(vecchioSito, vecchiaVer)
            If verEl Is Nothing Then Return 0

            verEl.SetAttribute("descr", nuovaVer)
            Dim formEl As XmlElement = CType(verEl.ParentNode, XmlElement)
            If nuovoSito <> "" AndAlso nuovoSito <> formEl.GetAttribute("descr") AndAlso formEl.GetElementsByTagName("ver").Count = 1 Then
                formEl.SetAttribute("descr", nuovoSito)
            End If

            If Salva() Then
                CaricaForms()
                Return 1
            End If
            Return 0
        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' True se una versione del form formName ha già i valori postati (coppie "nome=valore" url
    ''' encoded) per tutti i suoi campi text e password presenti nel post, password compresa.
    ''' </summary>
    Public Function checkVersionRegistered(ByVal postData() As String, ByVal formName As String) As Boolean
        Try
            If m_doc Is Nothing Then Me.Load()
            If m_doc Is Nothing OrElse postData Is Nothing Then Return False

            Dim postati As New Dictionary(Of String, String)
            For Each coppia As String In postData
                If coppia Is Nothing Then Continue For
                Dim pos As Integer = coppia.IndexOf("="c)
                If pos > 0 Then
                    Dim nome As String = HttpUtility.UrlDecode(coppia.Substring(0, pos))
                    If Not postati.ContainsKey(nome) Then postati.Add(nome, HttpUtility.UrlDecode(coppia.Substring(pos + 1)))
                End If
            Next

            For Each formEl As XmlElement In m_doc.GetElementsByTagName("form")
                If formEl.GetAttribute("name") = formName Then
                    For Each verEl As XmlElement In formEl.GetElementsByTagName("ver")
                        Dim uguale As Boolean = True
                        Dim conPassword As Boolean = False
                        For Each campo As XmlNode In verEl.ChildNodes
                            If TypeOf campo Is XmlElement AndAlso campo.Name <> "registrationdate" Then
                                Dim tipo As String = CType(campo, XmlElement).GetAttribute("type").ToLower
                                Dim nome As String = CType(campo, XmlElement).GetAttribute("name")
                                If (tipo = "text" OrElse tipo = "password") AndAlso postati.ContainsKey(nome) Then
                                    If postati(nome) <> campo.InnerText Then uguale = False
                                    If tipo = "password" Then conPassword = True
                                End If
                            End If
                        Next
                        If uguale AndAlso conPassword Then Return True
                    Next
                End If
            Next
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Return False
    End Function

#End Region

#Region " Metodi privati "

    Private Function Chiave() As String
        Return main.mnkCertificato.EncryptedKey(main.myCPin.PIN)
    End Function

    Private Function Salva() As Boolean
        If Cryptography.Utility.EncStringInFile(m_doc.OuterXml, m_fileName, Chiave()).Equals(0) Then
            Return True
        Else
            log.Error("Salva: impossibile cifrare " & m_fileName)
            Return False
        End If
    End Function

    Private Sub CaricaForms()
        Dim lista As New List(Of FormItem)
        If Not m_doc Is Nothing Then
            For Each formEl As XmlElement In m_doc.GetElementsByTagName("form")
                Dim item As New FormItem
                item.formname = formEl.GetAttribute("name")
                item.formdescription = formEl.GetAttribute("descr")
                Integer.TryParse(formEl.GetAttribute("autofill"), item.FormAutoFillValue)
                item.VersionCount = formEl.GetElementsByTagName("ver").Count
                lista.Add(item)
            Next
        End If
        m_forms = lista.ToArray()
    End Sub

    Private Function CercaForm(ByVal formName As String) As XmlElement
        For Each formEl As XmlElement In m_doc.GetElementsByTagName("form")
            If formEl.GetAttribute("name") = formName Then Return formEl
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' La versione verDescr del form con descrizione sito; se non c'è, la prima versione verDescr
    ''' di qualunque form (come CMacroCollection.Remove, che guarda solo la parte dopo "·").
    ''' </summary>
    Private Function CercaVersione(ByVal sito As String, ByVal verDescr As String) As XmlElement
        For Each formEl As XmlElement In m_doc.GetElementsByTagName("form")
            If formEl.GetAttribute("descr").Trim = sito Then
                For Each verEl As XmlElement In formEl.GetElementsByTagName("ver")
                    If verEl.GetAttribute("descr").Trim = verDescr Then Return verEl
                Next
            End If
        Next
        For Each verEl As XmlElement In m_doc.GetElementsByTagName("ver")
            If verEl.GetAttribute("descr").Trim = verDescr Then Return verEl
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' "sito · versione" dà sito e versione; un nome senza "·" è tutto versione.
    ''' </summary>
    Private Shared Sub DividiNome(ByVal nome As String, ByRef sito As String, ByRef versione As String)
        nome = Testo(nome)
        Dim pos As Integer = nome.IndexOf(ChrW(183))
        If pos >= 0 Then
            sito = nome.Substring(0, pos).Trim
            versione = nome.Substring(pos + 1).Trim
        Else
            sito = ""
            versione = nome.Trim
        End If
    End Sub

    Private Function CreaForm(ByVal doc As XmlDocument, ByVal dataToSave As DataTable) As XmlElement
        Dim formEl As XmlElement = doc.CreateElement("form")
        formEl.SetAttribute("name", dataToSave.TableName)
        formEl.SetAttribute("descr", Testo(m_description))
        formEl.SetAttribute("autofill", m_autoFill.ToString)
        formEl.AppendChild(CreaVersione(doc, dataToSave))
        Return formEl
    End Function

    ''' <summary>
    ''' Una versione con la data di registrazione e un elemento per ogni riga della tabella.
    ''' </summary>
    Private Function CreaVersione(ByVal doc As XmlDocument, ByVal dataToSave As DataTable) As XmlElement
        Dim verEl As XmlElement = doc.CreateElement("ver")
        verEl.SetAttribute("descr", Testo(m_macroName))

        ' AutoFiller legge l'attributo type di ogni figlio di ver prima di saltare registrationdate.
        Dim dataEl As XmlElement = doc.CreateElement("registrationdate")
        dataEl.SetAttribute("type", "date")
        dataEl.InnerText = Now.ToString("yyyy-MM-dd HH:mm:ss")
        verEl.AppendChild(dataEl)

        For Each riga As DataRow In dataToSave.Rows
            If riga.RowState = DataRowState.Deleted Then Continue For
            Dim tipo As String = Campo(riga, "type")
            Dim valore As String = Campo(riga, "value")

            Dim campoEl As XmlElement = doc.CreateElement(NomeTag(tipo))
            ' name e type servono sempre ad AutoFiller, anche se la tabella non li avesse
            campoEl.SetAttribute("name", Campo(riga, "name"))
            campoEl.SetAttribute("type", tipo)
            For Each col As DataColumn In dataToSave.Columns
                Dim nomeCol As String = col.ColumnName.ToLower
                If nomeCol <> "value" AndAlso nomeCol <> "name" AndAlso nomeCol <> "type" Then
                    campoEl.SetAttribute(XmlConvert.EncodeLocalName(col.ColumnName), Campo(riga, col.ColumnName))
                End If
            Next

            Select Case tipo.ToLower
                Case "checkbox"
                    campoEl.InnerText = Flag(valore)
                Case "radio"
                    ' opzione con il value dell'input (subvalue) e il suo stato
                    Dim opt As XmlElement = doc.CreateElement("option")
                    opt.SetAttribute("value", Campo(riga, "subvalue"))
                    opt.InnerText = Flag(valore)
                    campoEl.AppendChild(opt)
                Case "select-one", "select-multiple"
                    ' il valore della select è quello dell'opzione scelta
                    If valore <> "" Then
                        Dim opt As XmlElement = doc.CreateElement("option")
                        opt.SetAttribute("value", valore)
                        opt.InnerText = "True"
                        campoEl.AppendChild(opt)
                    End If
                Case Else
                    campoEl.InnerText = valore
            End Select
            verEl.AppendChild(campoEl)
        Next
        Return verEl
    End Function

    ''' <summary>
    ''' Il tag HTML del campo: AutoFiller cerca gli input per nome di elemento e le select con "select".
    ''' </summary>
    Private Shared Function NomeTag(ByVal tipo As String) As String
        Select Case tipo.ToLower
            Case "select-one", "select-multiple"
                Return "select"
            Case "textarea"
                Return "textarea"
            Case Else
                Return "input"
        End Select
    End Function

    Private Shared Function Campo(ByVal riga As DataRow, ByVal colonna As String) As String
        If Not riga.Table.Columns.Contains(colonna) Then Return ""
        If riga.IsNull(colonna) Then Return ""
        Return riga(colonna).ToString
    End Function

    ''' <summary>
    ''' AutoFiller converte in Boolean lo stato di checkbox, radio e option: "True" o "False".
    ''' </summary>
    Private Shared Function Flag(ByVal valore As String) As String
        Dim stato As Boolean
        If Boolean.TryParse(valore, stato) Then Return stato.ToString
        Dim numero As Double
        If Double.TryParse(valore, numero) Then Return (numero <> 0).ToString
        Return Boolean.FalseString
    End Function

    Private Shared Function Testo(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s
    End Function

#End Region

End Class
