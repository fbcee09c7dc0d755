''' <summary>
''' Data holder for one recorded macro: target program and file, window position, size and state,
''' page and frame, credentials and notes. No setter checks its value.
''' </summary>
Public Class CMacro

#Region " Variabili interne "

    ''' <summary>
    ''' The empty-string default lets a fresh object read IsToolBarMacro without error; that getter
    ''' returns "False" until ApplicationName is set to "iexplorer".
    ''' </summary>
    Private m_appName As String = ""
    Private m_fileName As String = ""
    Private m_fileSize As Long = 0
    Private m_md5 As String = ""
    Private m_windowClassName As String = ""
    Private m_windowCaption As String = ""
    ''' <summary>
    ''' This field has no initializer, but a Long field starts at 0 anyway, so it matches the other
    ''' position and size fields.
    ''' </summary>
    Private m_windowXPosition As Long
    Private m_windowYPosition As Long = 0
    Private m_url As String = ""
    Private m_macroFileName As String = ""
    Private m_windowXDim As Long = 0
    Private m_windowYDim As Long = 0
    Private m_windowStatus As Integer = 0
    Private m_frameName As String = ""
    Private m_frameURL As String = ""
    Private m_macroName As String = ""
    ''' <summary>
    ''' A DateTime is assigned to a String, so MacroTime starts as the construction time, formatted
    ''' with the current culture.
    ''' </summary>
    Private m_macroTime As String = System.DateTime.Now
    Private m_IEToolbarSize As Long = 0
    Private m_notes As String = ""
    Private m_password As String = ""
    Private m_user As String = ""
    ''' <summary>
    ''' The getter turns this default into the text "False" through CStr, unless ApplicationName is
    ''' "iexplorer".
    ''' </summary>
    Private m_IsToolBarMacro As Boolean = False

#End Region

#Region " Properties "

    Public Property ApplicationName() As String
        Get
            Return m_appName
        End Get
        Set(ByVal Value As String)
            m_appName = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return Me.m_fileName
        End Get
        Set(ByVal Value As String)
            Me.m_fileName = Value
        End Set
    End Property

    ''' <summary>
    ''' FileName, FileSize and MD5 are never computed from one another, so each keeps whatever was
    ''' last assigned, even if the three disagree.
    ''' </summary>
    Public Property FileSize() As Long
        Get
            Return Me.m_fileSize
        End Get
        Set(ByVal Value As Long)
            Me.m_fileSize = Value
        End Set
    End Property

    Public Property MD5() As String
        Get
            Return Me.m_md5
        End Get
        Set(ByVal Value As String)
            Me.m_md5 = Value
        End Set
    End Property

    Public Property WindowsClassName() As String
        Get
            Return Me.m_windowClassName
        End Get
        Set(ByVal Value As String)
            Me.m_windowClassName = Value
        End Set
    End Property

    Public Property WindowCaption() As String
        Get
            Return Me.m_windowCaption
        End Get
        Set(ByVal Value As String)
            Me.m_windowCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Position and size values are stored as given, so negative or zero numbers pass through
    ''' unchanged.
    ''' </summary>
    Public Property WindowXPosition() As Long
        Get
            Return Me.m_windowXPosition
        End Get
        Set(ByVal Value As Long)
            Me.m_windowXPosition = Value
        End Set
    End Property

    Public Property WindowYPosition() As Long
        Get
            Return Me.m_windowYPosition
        End Get
        Set(ByVal Value As Long)
            Me.m_windowYPosition = Value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return Me.m_url
        End Get
        Set(ByVal Value As String)
            Me.m_url = Value
        End Set
    End Property

    Public Property MacroFileName() As String
        Get
            Return Me.m_macroFileName
        End Get
        Set(ByVal Value As String)
            Me.m_macroFileName = Value
        End Set
    End Property

    Public Property WindowXDim() As Long
        Get
            Return Me.m_windowXDim
        End Get
        Set(ByVal Value As Long)
            Me.m_windowXDim = Value
        End Set
    End Property

    Public Property WindowYDim() As Long
        Get
            Return Me.m_windowYDim
        End Get
        Set(ByVal Value As Long)
            Me.m_windowYDim = Value
        End Set
    End Property

    Public Property WindowStatus() As Integer
        Get
            Return Me.m_windowStatus
        End Get
        Set(ByVal Value As Integer)
            Me.m_windowStatus = Value
        End Set
    End Property

    Public Property FrameName() As String
        Get
            Return Me.m_frameName
        End Get
        Set(ByVal Value As String)
            Me.m_frameName = Value
        End Set
    End Property

    Public Property FrameUrl() As String
        Get
            Return Me.m_frameURL
        End Get
        Set(ByVal Value As String)
            Me.m_frameURL = Value
        End Set
    End Property

    Public Property MacroName() As String
        Get
            Return Me.m_macroName
        End Get
        Set(ByVal Value As String)
            Me.m_macroName = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any text, so after assignment MacroTime may no longer be a date at all.
    ''' </summary>
    Public Property MacroTime() As String
        Get
            Return Me.m_macroTime
        End Get
        Set(ByVal Value As String)
            Me.m_macroTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing ties this size to IsToolBarMacro; each is set and read on its own.
    ''' </summary>
    Public Property IEToolbarSize() As Long
        Get
            Return Me.m_IEToolbarSize
        End Get
        Set(ByVal Value As Long)
            Me.m_IEToolbarSize = Value
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return Me.m_notes
        End Get
        Set(ByVal Value As String)
            Me.m_notes = Value
        End Set
    End Property

    ''' <summary>
    ''' User and Password are returned exactly as assigned, with no encoding applied by this class.
    ''' </summary>
    Public Property Password() As String
        Get
            Return Me.m_password
        End Get
        Set(ByVal Value As String)
            Me.m_password = Value
        End Set
    End Property

    Public Property User() As String
        Get
            Return Me.m_user
        End Get
        Set(ByVal Value As String)
            Me.m_user = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Boolean but exposed as the text "True" or "False". When ApplicationName is
    ''' "iexplorer" in any casing, the result is True; reading it changes nothing.
    ''' </summary>
    Public Property IsToolBarMacro() As String
        Get
            ' ToLower followed by Equals makes this an exact whole-string test, so "IExplorer"
            ' matches but "iexplorer.exe" does not.
            If Me.ApplicationName.ToLower.Equals("iexplorer") Then
                Return CStr(True)
            End If
            ' The application name is checked on every read, so the result follows the current
            ' ApplicationName rather than the stored flag. For example, set the flag to "False",
            ' then set ApplicationName to "iexplorer": reads return "True" while the field stays
            ' False. Change the name back and reads return "False" again.
            Return CStr(Me.m_IsToolBarMacro)
        End Get
        Set(ByVal Value As String)
            ' Text other than "True", "False" or a number throws InvalidCastException here. A
            ' Nothing ApplicationName makes ToLower throw in both getter and setter.
            If Me.ApplicationName.ToLower.Equals("iexplorer") Then
                ' In this branch Value is never converted, so even text that could not become a
                ' Boolean is ignored without an exception.
                Me.m_IsToolBarMacro = True
            Else
                ' The implicit String-to-Boolean conversion accepts "True" or "False" in any
                ' casing, and numeric text as well. So "1" or "-5" store True, and "0" stores
                ' False.
                Me.m_IsToolBarMacro = Value
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The field initializers supply the empty strings and zeros, and MacroTime gets the
    ''' construction time.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
