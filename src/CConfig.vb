Imports System.IO
Imports System.Xml
Imports Belleno.XML
Imports Belleno.Cryptography

''' <summary>
''' Holds the application's settings in fields and keeps them in an encrypted XML file at the path
''' given to the constructor. The constructor fills every field in one of three ways: by importing a
''' plain config.xml, by decrypting the existing file, or by writing defaults. SaveCryptoXML writes
''' the current field values back. Changing a property only changes memory, so callers must call
''' SaveCryptoXML for the change to reach the file.
''' </summary>
Public Class CConfig
    ' Log4Net
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    'Default VALUE
    Private Const DEFAULT_INFO_OLD_MACRO As Boolean = False
    ''' <summary>
    ''' These defaults are used both when CreateXMLCryptoFile builds a new file and when LoadOldXML
    ''' finds a column missing. Changing one affects both paths, but not values already stored in an
    ''' existing encrypted file.
    ''' </summary>
    Private Const DEFAULT_PINDEFAULT As Boolean = True
    Private Const DEFAULT_WARNING_REC As Boolean = True
    Private Const DEFAULT_ASK_TB As Boolean = True
    Private Const DEFAULT_WANT_TB As Boolean = True
    ''' <summary>
    ''' Timeouts are plain Integers with no unit attached and no range check here, so whatever the
    ''' file holds is returned as is.
    ''' </summary>
    Private Const DEFAULT_PIN_TIMEOUT As Integer = 10000
    Private Const DEFAULT_PROCESS_TIMEOUT As Integer = 10000
    Private Const DEFAULT_ACTIVEMONITOR_TIMEOUT As Integer = 1500
    ''' <summary>
    ''' The Int16 type matches the CShort conversion on load. A stored value outside -32768..32767
    ''' makes LoadCryptoConfigData throw and return False.
    ''' </summary>
    Private Const DEFAULT_SPEED_FACTOR As Int16 = 0
    ''' <summary>
    ''' Hotkeys are stored and returned as text such as "SHIFT + F9"; nothing in this class parses
    ''' them.
    ''' </summary>
    Private Const DEFAULT_HK_START_REC As String = "SHIFT + F9"
    Private Const DEFAULT_HK_STOP_REC As String = "SHIFT + F10"
    Private Const DEFAULT_IE_EXPIRE_URL As Boolean = True
    Private Const DEFAULT_LANGUAGE As String = "italian"
    Private Const DEFAULT_SHOWALERTSUBMIT As Boolean = True
    Private Const DEFAULT_SEVEONSUBMIT As Boolean = True

    ''' <summary>
    ''' These toolbar position defaults are Int16 but are widened into the Integer fields m_tbxpos
    ''' and m_tbypos.
    ''' </summary>
    Private Const DEFAULT_TBXPOS As Int16 = 0
    Private Const DEFAULT_TBYPOS As Int16 = 0

    ''' <summary>
    ''' LoadOldXML reads only the first row of this table from the DataSet built by ReadXml over the
    ''' old plain file.
    ''' </summary>
    Private Const TABLE_CONFIG As String = "Config"

    ''' <summary>
    ''' Each setting appears in five places: a property, an element written in SaveCryptoXML, a read
    ''' in LoadCryptoConfigData, a default in CreateXMLCryptoFile and a column in LoadOldXML. A new
    ''' setting must be added to all five, or it will not be persisted, restored or imported.
    ''' </summary>
    Private m_infoOldMacro As Boolean
    Private m_isPinDefault As Boolean
    Private m_warningRec As Boolean
    Private m_askTB As Boolean
    Private m_wantTB As Boolean
    Private m_expireIE As Boolean
    Private m_pinTimeOut As Integer
    Private m_processTimeOut As Integer
    Private m_activeMonitorTimeOut As Integer
    Private m_speedFactor As Int16
    Private m_hkStartRec As String
    Private m_hkStopRec As String
    ''' <summary>
    ''' This holds a hash, not the PIN itself. When nothing better is available, both
    ''' CreateXMLCryptoFile and LoadOldXML fill it with MD5.HashString of DEFAULT_PIN.
    ''' </summary>
    Private m_hashedPin As String
    Private m_currentLanguage As String
    ''' <summary>
    ''' These UI settings stay strings even though their defaults are numbers ("3", "32", "48",
    ''' "279"). No conversion happens in this class, so callers must parse them.
    ''' </summary>
    Private m_tbText As String
    Private m_iconTvSize As String
    Private m_iconLvSize As String
    Private m_iconTbSize As String
    Private m_iconStyle As String
    Private m_splitDistance As String
    Private m_SaveOnSubmit As Boolean
    Private m_AlertAutoSubmit As Boolean
    ''' <summary>
    ''' These are the toolbar position, exposed as Xpos and Ypos and persisted under those element
    ''' names.
    ''' </summary>
    Private m_tbxpos As Integer
    Private m_tbypos As Integer

    ''' <summary>
    ''' This is the target of every encrypted read and write. The constructor sets it first so the
    ''' load, create and save helpers all see it.
    ''' </summary>
    Private m_pathXML As String

#Region "Get/Set"
    Public Property InfoOldMacro() As Boolean
        Get
            Return m_infoOldMacro
        End Get
        Set(ByVal value As Boolean)
            m_infoOldMacro = value
        End Set
    End Property

    Public Property IsPinDefault() As Boolean
        Get
            Return m_isPinDefault
        End Get
        Set(ByVal value As Boolean)
            m_isPinDefault = value
        End Set
    End Property

    Public Property WarningRec() As Boolean
        Get
            Return m_warningRec
        End Get
        Set(ByVal value As Boolean)
            m_warningRec = value
        End Set
    End Property

    Public Property AskTB() As Boolean
        Get
            Return m_askTB
        End Get
        Set(ByVal value As Boolean)
            m_askTB = value
        End Set
    End Property

    Public Property WantTB() As Boolean
        Get
            Return m_wantTB
        End Get
        Set(ByVal value As Boolean)
            m_wantTB = value
        End Set
    End Property

    Public Property ExpireIE() As Boolean
        Get
            Return m_expireIE
        End Get
        Set(ByVal value As Boolean)
            m_expireIE = value
        End Set
    End Property

    Public Property PinTimeOut() As Integer
        Get
            Return m_pinTimeOut
        End Get
        Set(ByVal value As Integer)
            m_pinTimeOut = value
        End Set
    End Property

    Public Property ProcessTimeOut() As Integer
        Get
            Return m_processTimeOut
        End Get
        Set(ByVal value As Integer)
            m_processTimeOut = value
        End Set
    End Property

    Public Property ActiveMonitorTimeOut() As Integer
        Get
            Return m_activeMonitorTimeOut
        End Get
        Set(ByVal value As Integer)
            m_activeMonitorTimeOut = value
        End Set
    End Property

    Public Property SpeedFactor() As Int16
        Get
            Return m_speedFactor
        End Get
        Set(ByVal value As Int16)
            m_speedFactor = value
        End Set
    End Property

    Public Property HotKeyStartRec() As String
        Get
            Return m_hkStartRec
        End Get
        Set(ByVal value As String)
            m_hkStartRec = value
        End Set
    End Property

    Public Property HotKeyStopRec() As String
        Get
            Return m_hkStopRec
        End Get
        Set(ByVal value As String)
            m_hkStopRec = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the string as given, with no hashing, unlike the defaults, which are
    ''' MD5.HashString of DEFAULT_PIN.
    ''' </summary>
    Public Property HashedPin() As String
        Get
            Return m_hashedPin
        End Get
        Set(ByVal value As String)
            m_hashedPin = value
        End Set
    End Property

    Public Property CurrentLanguage() As String
        Get
            Return m_currentLanguage
        End Get
        Set(ByVal value As String)
            m_currentLanguage = value
        End Set
    End Property

    Public Property TbText() As String
        Get
            Return m_tbText
        End Get
        Set(ByVal value As String)
            m_tbText = value
        End Set
    End Property

    Public Property IconTvSize() As String
        Get
            Return m_iconTvSize
        End Get
        Set(ByVal value As String)
            m_iconTvSize = value
        End Set
    End Property

    Public Property IconLvSize() As String
        Get
            Return m_iconLvSize
        End Get
        Set(ByVal value As String)
            m_iconLvSize = value
        End Set
    End Property

    Public Property IconTbSize() As String
        Get
            Return m_iconTbSize
        End Get
        Set(ByVal value As String)
            m_iconTbSize = value
        End Set
    End Property

    Public Property IconStyle() As String
        Get
            Return m_iconStyle
        End Get
        Set(ByVal value As String)
            m_iconStyle = value
        End Set
    End Property

    Public Property SplitDistance() As String
        Get
            Return m_splitDistance
        End Get
        Set(ByVal value As String)
            m_splitDistance = value
        End Set
    End Property

    ''' <summary>
    ''' This is persisted under the element name SaveOnSubmit and imported from the column of the
    ''' same name.
    ''' </summary>
    Public Property SaveOnSubmit() As Boolean
        Get
            Return m_SaveOnSubmit
        End Get
        Set(ByVal value As Boolean)
            m_SaveOnSubmit = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is m_AlertAutoSubmit, but both the encrypted file and the old file use the
    ''' name ShowAutoSubmitAlert.
    ''' </summary>
    Public Property ShowAutoSubmitAlert() As Boolean
        Get
            Return m_AlertAutoSubmit
        End Get
        Set(ByVal value As Boolean)
            m_AlertAutoSubmit = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' This sits outside the Get/Set region but is saved and loaded like every other setting.
    ''' </summary>
    Public Property Xpos() As Integer
        Get
            Return m_tbxpos
        End Get
        Set(ByVal value As Integer)
            m_tbxpos = value
        End Set
    End Property

    Public Property Ypos() As Integer
        Get
            Return m_tbypos
        End Get
        Set(ByVal value As Integer)
            m_tbypos = value
        End Set
    End Property

#Region "Costructor e metodi pubblici"
    ''' <summary>
    ''' The constructor picks a source in order: a plain config.xml that imports correctly, then the
    ''' encrypted file at pathXML, then defaults. Any exception is logged and swallowed, so the
    ''' caller always gets an object, with fields possibly still at their type defaults if the
    ''' failure came early.
    ''' </summary>
    Public Sub New(ByVal pathXML As String)
        Try
            m_pathXML = pathXML
            ' An imported config.xml goes straight into the encrypted file. The plain file is
            ' deleted only when SaveCryptoXML returns True, so a failed encryption leaves it in
            ' place to be imported again on the next start.
            If File.Exists("config.xml") AndAlso LoadOldXML("config.xml") Then
                If SaveCryptoXML() Then File.Delete("config.xml")
            ElseIf Not LoadCryptoConfigData() Then
                ' CreateXMLCryptoFile already sets every field to its default and writes the file.
                ' The following SaveCryptoXML writes the same values a second time, and its result
                ' is ignored.
                CreateXMLCryptoFile()
                SaveCryptoXML()
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole document from the fields on every call, so the element names here define
    ''' the format that LoadCryptoConfigData reads back. Returns True only when the encryption
    ''' helper returns 0, and False on a non-zero result or any exception; the fields are never
    ''' modified.
    ''' </summary>
    Public Function SaveCryptoXML() As Boolean
        Try
            Dim doc As New XmlDocument()
            Dim root As XmlElement = doc.CreateElement("config")
            doc.AppendChild(root)

            ' Element names must stay identical to the names read in LoadCryptoConfigData,
            ' including case, such as ShowAutoSubmitAlert and SaveOnSubmit.
            XMLManage.AddNewNode(root, "infoOldMacro", m_infoOldMacro)
            XMLManage.AddNewNode(root, "isPinDefault", m_isPinDefault)
            XMLManage.AddNewNode(root, "warningRec", m_warningRec)
            XMLManage.AddNewNode(root, "askTB", m_askTB)
            XMLManage.AddNewNode(root, "wantTB", m_wantTB)
            XMLManage.AddNewNode(root, "expireIE", m_expireIE)
            XMLManage.AddNewNode(root, "pinTimeOut", m_pinTimeOut)
            XMLManage.AddNewNode(root, "processTimeOut", m_processTimeOut)
            XMLManage.AddNewNode(root, "activeMonitorTimeOut", m_activeMonitorTimeOut)
            XMLManage.AddNewNode(root, "speedFactor", m_speedFactor)
            XMLManage.AddNewNode(root, "hkStartRec", m_hkStartRec)
            XMLManage.AddNewNode(root, "hkStopRec", m_hkStopRec)
            XMLManage.AddNewNode(root, "hashedPin", m_hashedPin)
            XMLManage.AddNewNode(root, "currentLanguage", m_currentLanguage)
            XMLManage.AddNewNode(root, "tbText", m_tbText)
            XMLManage.AddNewNode(root, "iconTvSize", m_iconTvSize)
            XMLManage.AddNewNode(root, "iconLvSize", m_iconLvSize)
            XMLManage.AddNewNode(root, "iconTbSize", m_iconTbSize)
            XMLManage.AddNewNode(root, "iconStyle", m_iconStyle)
            XMLManage.AddNewNode(root, "splitDistance", m_splitDistance)
            XMLManage.AddNewNode(root, "ShowAutoSubmitAlert", m_AlertAutoSubmit)
            XMLManage.AddNewNode(root, "SaveOnSubmit", m_SaveOnSubmit)
            XMLManage.AddNewNode(root, "Xpos", m_tbxpos)
            XMLManage.AddNewNode(root, "Ypos", m_tbypos)

            ' The document text is encrypted with the same fixed key literal that
            ' LoadCryptoConfigData and CreateXMLCryptoFile use. All three must keep the same key,
            ' or a file written by one cannot be decrypted by another.
            If Utility.EncStringInFile(doc.InnerXml, m_pathXML, "!HyperBelleno()").Equals(0) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

#End Region

#Region "Metodi privati"

    ''' <summary>
    ''' Decrypts the file at m_pathXML and copies each element into its field. Returns False with no
    ''' field touched when the file is missing or decryption does not return 0. If a conversion
    ''' throws midway, it also returns False, but the fields assigned before the failure keep their
    ''' new values.
    ''' </summary>
    Private Function LoadCryptoConfigData() As Boolean
        Dim xDoc As XmlDocument = Nothing
        Dim root As XmlElement = Nothing
        Try
            If File.Exists(m_pathXML) Then
                Dim xml As String = ""
                ' The helper fills xml by reference, and the code treats a return of 0 as success;
                ' only then is the text parsed.
                If Utility.DecFileInString(xml, m_pathXML, "!HyperBelleno()").Equals(0) Then
                    xDoc = New XmlDocument()
                    xDoc.InnerXml = xml
                    ' FirstChild is cast to XmlElement, so the decrypted text must begin with the
                    ' config element itself. SaveCryptoXML writes InnerXml with no declaration,
                    ' which satisfies this; a leading declaration or comment would make the cast
                    ' throw.
                    root = CType(xDoc.FirstChild, XmlElement)

                    ' For text values, CBool accepts "True"/"False" and CInt accepts decimal
                    ' digits, for example "10000" becomes 10000 for pinTimeOut. An empty or
                    ' non-numeric value throws and sends control to the Catch, which returns
                    ' False.
                    m_infoOldMacro = CBool(XMLManage.GetValueNode(root, "infoOldMacro"))
                    m_isPinDefault = CBool(XMLManage.GetValueNode(root, "isPinDefault"))
                    m_warningRec = CBool(XMLManage.GetValueNode(root, "warningRec"))
                    m_askTB = CBool(XMLManage.GetValueNode(root, "askTB"))
                    m_wantTB = CBool(XMLManage.GetValueNode(root, "wantTB"))
                    m_expireIE = CBool(XMLManage.GetValueNode(root, "expireIE"))
                    m_pinTimeOut = CInt(XMLManage.GetValueNode(root, "pinTimeOut"))
                    m_processTimeOut = CInt(XMLManage.GetValueNode(root, "processTimeOut"))
                    m_activeMonitorTimeOut = CInt(XMLManage.GetValueNode(root, "activeMonitorTimeOut"))
                    ' CShort throws OverflowException for text outside the Int16 range, which also
                    ' ends the load with False.
                    m_speedFactor = CShort(XMLManage.GetValueNode(root, "speedFactor"))
                    m_hkStartRec = CStr(XMLManage.GetValueNode(root, "hkStartRec"))
                    m_hkStopRec = CStr(XMLManage.GetValueNode(root, "hkStopRec"))
                    m_hashedPin = CStr(XMLManage.GetValueNode(root, "hashedPin"))
                    m_currentLanguage = CStr(XMLManage.GetValueNode(root, "currentLanguage"))
                    m_tbText = CStr(XMLManage.GetValueNode(root, "tbText"))
                    m_iconTvSize = CStr(XMLManage.GetValueNode(root, "iconTvSize"))
                    m_iconLvSize = CStr(XMLManage.GetValueNode(root, "iconLvSize"))
                    m_iconTbSize = CStr(XMLManage.GetValueNode(root, "iconTbSize"))
                    m_iconStyle = CStr(XMLManage.GetValueNode(root, "iconStyle"))
                    m_splitDistance = CStr(XMLManage.GetValueNode(root, "splitDistance"))
                    m_SaveOnSubmit = CBool(CStr(XMLManage.GetValueNode(root, "SaveOnSubmit")))
                    m_AlertAutoSubmit = CBool(CStr(XMLManage.GetValueNode(root, "ShowAutoSubmitAlert")))
                    m_tbxpos = CInt(CStr(XMLManage.GetValueNode(root, "Xpos")))
                    m_tbypos = CInt(CStr(XMLManage.GetValueNode(root, "Ypos")))
                    ' True is returned only after all 24 fields have been assigned.
                    Return True
                End If
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Resets every field to its default and writes those values, encrypted, to m_pathXML,
    ''' replacing whatever was there. The encryption helper's return value is discarded here.
    ''' </summary>
    Private Sub CreateXMLCryptoFile()
        Try
            Dim doc As New XmlDocument()
            Dim root As XmlElement = doc.CreateElement("config")
            doc.AppendChild(root)

            'infoOldMacro
            m_infoOldMacro = DEFAULT_INFO_OLD_MACRO
            ' Each field is assigned before its node is added. If a later step throws, the fields
            ' already set hold defaults, the rest keep their previous values, and nothing is
            ' written to disk.
            XMLManage.AddNewNode(root, "infoOldMacro", m_infoOldMacro)

            'isPinDefault
            m_isPinDefault = DEFAULT_PINDEFAULT
            XMLManage.AddNewNode(root, "isPinDefault", m_isPinDefault)

            'warningRec
            m_warningRec = DEFAULT_WARNING_REC
            XMLManage.AddNewNode(root, "warningRec", m_warningRec)

            'AskTB
            m_askTB = DEFAULT_ASK_TB
            XMLManage.AddNewNode(root, "askTB", m_askTB)

            'WantTB
            m_wantTB = DEFAULT_WANT_TB
            XMLManage.AddNewNode(root, "wantTB", m_wantTB)

            'Expireurl
            m_expireIE = DEFAULT_IE_EXPIRE_URL
            XMLManage.AddNewNode(root, "expireIE", m_expireIE)

            'Pintimeout
            m_pinTimeOut = DEFAULT_PIN_TIMEOUT
            XMLManage.AddNewNode(root, "pinTimeOut", m_pinTimeOut)

            'processTimeOut
            m_processTimeOut = DEFAULT_PROCESS_TIMEOUT
            XMLManage.AddNewNode(root, "processTimeOut", m_processTimeOut)

            'activeMonitorTimeOut
            m_activeMonitorTimeOut = DEFAULT_ACTIVEMONITOR_TIMEOUT
            XMLManage.AddNewNode(root, "activeMonitorTimeOut", m_activeMonitorTimeOut)

            'SpeedFactor
            m_speedFactor = DEFAULT_SPEED_FACTOR
            XMLManage.AddNewNode(root, "speedFactor", m_speedFactor)

            'hkStartRec
            m_hkStartRec = DEFAULT_HK_START_REC
            XMLManage.AddNewNode(root, "hkStartRec", m_hkStartRec)

            'hkStopRec
            m_hkStopRec = DEFAULT_HK_STOP_REC
            XMLManage.AddNewNode(root, "hkStopRec", m_hkStopRec)

            'hashedPin
            m_hashedPin = MD5.HashString(DEFAULT_PIN, False)
            ' The default PIN goes into the file only as the output of MD5.HashString, never in
            ' plain form.
            XMLManage.AddNewNode(root, "hashedPin", m_hashedPin)

            'currentLanguage
            m_currentLanguage = DEFAULT_LANGUAGE
            XMLManage.AddNewNode(root, "currentLanguage", m_currentLanguage)

            'TbText
            m_tbText = "3"
            ' These text defaults have no named constant. LoadOldXML repeats the same literals
            ' ("3", "32", "48", "48", "xp", "279"), so both places must change together.
            XMLManage.AddNewNode(root, "tbText", m_tbText)

            'IconTvSize
            m_iconTvSize = "32"
            XMLManage.AddNewNode(root, "iconTvSize", m_iconTvSize)

            'IconLvSize
            m_iconLvSize = "48"
            XMLManage.AddNewNode(root, "iconLvSize", m_iconLvSize)

            'IconTbSize
            m_iconTbSize = "48"
            XMLManage.AddNewNode(root, "iconTbSize", m_iconTbSize)

            'IconStyle
            m_iconStyle = "xp"
            XMLManage.AddNewNode(root, "iconStyle", m_iconStyle)

            'SplitDistance
            m_splitDistance = "279"
            XMLManage.AddNewNode(root, "splitDistance", m_splitDistance)

            'Popup AlertAutoSubmitting
            m_AlertAutoSubmit = DEFAULT_SHOWALERTSUBMIT
            XMLManage.AddNewNode(root, "ShowAutoSubmitAlert", m_AlertAutoSubmit)

            'Popup SaveOnSubmitting
            m_SaveOnSubmit = DEFAULT_SEVEONSUBMIT
            XMLManage.AddNewNode(root, "SaveOnSubmit", m_SaveOnSubmit)

            'Posizione Toolbar
            m_tbxpos = DEFAULT_TBXPOS
            XMLManage.AddNewNode(root, "Xpos", m_tbxpos)

            m_tbypos = DEFAULT_TBYPOS
            XMLManage.AddNewNode(root, "Ypos", m_tbypos)

            Utility.EncStringInFile(doc.InnerXml, m_pathXML, "!HyperBelleno()")

        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Imports the old plain settings file through a DataSet. For each setting it uses the column
    ''' if present and otherwise the default, so an older file that lacks newer columns still
    ''' imports. Returns False on any read or conversion error, keeping whatever fields were set
    ''' before the error.
    ''' </summary>
    Private Function LoadOldXML(ByVal path As String) As Boolean
        Try
            'leggo e carico xml
            Dim dtSet As New DataSet()
            ' The file is read from Application.StartupPath joined with a backslash, whatever the
            ' current directory is.
            dtSet.ReadXml(Application.StartupPath & "\" & path)
            ' Only row 0 is used. A missing Config table makes Tables return Nothing and an empty
            ' table has no row 0; both throw here, so the method returns False before any field
            ' changes.
            Dim config As DataRow = dtSet.Tables(TABLE_CONFIG).Rows(0)

            'Alcuni campi di importazione xml hanno un valore differente!!
            'infoOldMacro
            If dtSet.Tables(TABLE_CONFIG).Columns("InfoOldMacro") Is Nothing Then
                m_infoOldMacro = DEFAULT_INFO_OLD_MACRO
            Else
                ' A column that exists but holds DBNull in row 0 makes CBool throw, which ends the
                ' import with False instead of falling back to the default.
                m_infoOldMacro = CBool(config("InfoOldMacro"))
            End If

            'PinInsert
            If dtSet.Tables(TABLE_CONFIG).Columns("PinDefault") Is Nothing Then
                m_isPinDefault = DEFAULT_PINDEFAULT
            Else
                m_isPinDefault = CBool(config("PinDefault"))
            End If

            'warningRec
            If dtSet.Tables(TABLE_CONFIG).Columns("RecWarning") Is Nothing Then
                m_warningRec = DEFAULT_WARNING_REC
            Else
                m_warningRec = CBool(config("RecWarning"))
            End If

            'AskTB
            If dtSet.Tables(TABLE_CONFIG).Columns("AskTB") Is Nothing Then
                m_askTB = DEFAULT_ASK_TB
            Else
                m_askTB = CBool(config("AskTB"))
            End If

            'WantTB
            If dtSet.Tables(TABLE_CONFIG).Columns("WantTB") Is Nothing Then
                m_wantTB = DEFAULT_WANT_TB
            Else
                m_wantTB = CBool(config("WantTB"))
            End If

            'UrlExpire
            If dtSet.Tables(TABLE_CONFIG).Columns("UrlExpire") Is Nothing Then
                m_expireIE = DEFAULT_IE_EXPIRE_URL
            Else
                m_expireIE = CBool(config("UrlExpire"))
            End If


            'Pintimeout
            If dtSet.Tables(TABLE_CONFIG).Columns("PinTimeout") Is Nothing Then
                m_pinTimeOut = DEFAULT_PIN_TIMEOUT
            Else
                ' Without a schema, ReadXml loads columns as strings, so CInt parses text such as
                ' "10000" into 10000.
                m_pinTimeOut = CInt(config("PinTimeout"))
            End If

            'processTimeOut
            If dtSet.Tables(TABLE_CONFIG).Columns("ProcessTimeout") Is Nothing Then
                m_processTimeOut = DEFAULT_PROCESS_TIMEOUT
            Else
                m_processTimeOut = CInt(config("ProcessTimeout"))
            End If

            'activeMonitorTimeOut
            If dtSet.Tables(TABLE_CONFIG).Columns("ActiveMonitorTimeout") Is Nothing Then
                m_activeMonitorTimeOut = DEFAULT_ACTIVEMONITOR_TIMEOUT
            Else
                m_activeMonitorTimeOut = CInt(config("ActiveMonitorTimeout"))
            End If

            'SpeedFactor
            If dtSet.Tables(TABLE_CONFIG).Columns("SpeedFactor") Is Nothing Then
                m_speedFactor = DEFAULT_SPEED_FACTOR
            Else
                m_speedFactor = CShort(config("SpeedFactor"))
            End If

            'hkStartRec
            If dtSet.Tables(TABLE_CONFIG).Columns("RecStart") Is Nothing Then
                m_hkStartRec = DEFAULT_HK_START_REC
            Else
                m_hkStartRec = CStr(config("RecStart"))
            End If

            'hkStopRec
            If dtSet.Tables(TABLE_CONFIG).Columns("RecStop") Is Nothing Then
                m_hkStopRec = DEFAULT_HK_STOP_REC
            Else
                m_hkStopRec = CStr(config("RecStop"))
            End If

            'hashedPin
            If dtSet.Tables(TABLE_CONFIG).Columns("Key") Is Nothing Then
                ' A present Key column is copied as is, with no hashing; only its absence brings
                ' in the MD5 hash of DEFAULT_PIN.
                m_hashedPin = MD5.HashString(DEFAULT_PIN, False)
            Else
                m_hashedPin = CStr(config("Key"))
            End If

            'CurrentLanguage
            If dtSet.Tables(TABLE_CONFIG).Columns("Language") Is Nothing Then
                m_currentLanguage = DEFAULT_LANGUAGE
            Else
                m_currentLanguage = CStr(config("Language"))
            End If

            'TbText
            If dtSet.Tables(TABLE_CONFIG).Columns("TbText") Is Nothing Then
                m_tbText = "3"
            Else
                m_tbText = CStr(config("TbText"))
            End If

            'iconTvSize
            If dtSet.Tables(TABLE_CONFIG).Columns("IconTvSize") Is Nothing Then
                m_iconTvSize = "32"
            Else
                m_iconTvSize = CStr(config("IconTvSize"))
            End If

            'iconLvSize
            If dtSet.Tables(TABLE_CONFIG).Columns("IconLvSize") Is Nothing Then
                m_iconLvSize = "48"
            Else
                m_iconLvSize = CStr(config("IconLvSize"))
            End If

            'iconTbSize
            If dtSet.Tables(TABLE_CONFIG).Columns("IconTbSize") Is Nothing Then
                m_iconTbSize = "48"
            Else
                m_iconTbSize = CStr(config("IconTbSize"))
            End If

            'iconStyle
            If dtSet.Tables(TABLE_CONFIG).Columns("IconStyle") Is Nothing Then
                m_iconStyle = "xp"
            Else
                m_iconStyle = CStr(config("IconStyle"))
            End If

            'SplitDistance
            If dtSet.Tables(TABLE_CONFIG).Columns("SplitDistance") Is Nothing Then
                m_splitDistance = "279"
            Else
                m_splitDistance = CStr(config("SplitDistance"))
            End If

            'AutoSubmitAlert
            If dtSet.Tables(TABLE_CONFIG).Columns("ShowAutoSubmitAlert") Is Nothing Then
                m_AlertAutoSubmit = DEFAULT_SHOWALERTSUBMIT
            Else
                m_AlertAutoSubmit = CBool(config("ShowAutoSubmitAlert"))

            End If

            'SaveOnSubmit
            If dtSet.Tables(TABLE_CONFIG).Columns("SaveOnSubmit") Is Nothing Then
                m_SaveOnSubmit = DEFAULT_SEVEONSUBMIT
            Else
                m_SaveOnSubmit = CBool(config("SaveOnSubmit"))
            End If

            'ToolBAr position
            If dtSet.Tables(TABLE_CONFIG).Columns("Xpos") Is Nothing Then
                m_tbxpos = DEFAULT_TBXPOS
            Else
                m_tbxpos = CInt(config("Xpos"))
            End If

            If dtSet.Tables(TABLE_CONFIG).Columns("Ypos") Is Nothing Then
                m_tbypos = DEFAULT_TBYPOS
            Else
                m_tbypos = CInt(config("Ypos"))
            End If

            ' Reaching this point means all 24 fields were set. The constructor then encrypts them
            ' through SaveCryptoXML.
            Return True
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function
#End Region
End Class
