''' <summary>
''' Plain data holder for one monitored window or process. It has no logic beyond get and set, so
''' every value is whatever the caller last stored.
''' </summary>
Public Class ActiveProcess  
    ''' <summary>
    ''' rTime keeps the Date default, 1 January of year 1, until regTime is set.
    ''' </summary>
    Private rTime As Date
    ''' <summary>
    ''' appName starts as "", so applicationName returns an empty string before any set. fileName,
    ''' by contrast, returns Nothing, so callers must test the two differently.
    ''' </summary>
    Private appName As String = ""
    ''' <summary>
    ''' fname, frName, frUrl, MName and m_strNote start as Nothing rather than "", so their getters
    ''' return Nothing until set. The other string fields start empty.
    ''' </summary>
    Private fname As String
    ''' <summary>
    ''' fsize holds whatever fileSize was last given. The setter checks nothing, so zero and
    ''' negative sizes are stored as they are.
    ''' </summary>
    Private fsize As Long  = 0
    ''' <summary>
    ''' fMD5 is kept exactly as given. The class neither computes nor checks the digest, so its
    ''' letter case and length are whatever the caller stored.
    ''' </summary>
    Private fMD5 As String = ""
    Private wClassName As String = ""
    Private wCaption As String = ""
    Private wXPosition As Integer = 0
    Private wYPosition As Integer = 0
    ''' <summary>
    ''' wXDim, wYDim and the Prev fields have no initializer, but as Integer fields they still start
    ''' at 0, the same as wXPosition and wYPosition.
    ''' </summary>
    Private wXDim As Integer
    Private wYDim As Integer
    ''' <summary>
    ''' The class never copies the current position or size into the Prev fields. A caller keeping a
    ''' before and after pair must copy each value across itself before overwriting the current
    ''' ones.
    ''' </summary>
    Private wXPositionPrev As Integer
    Private wYPositionPrev As Integer
    Private wXDimPrev As Integer
    Private wYDimPrev As Integer
    ''' <summary>
    ''' wStatus and wHandle are plain Long storage starting at 0, and no value in them is
    ''' interpreted here.
    ''' </summary>
    Private wStatus As Long
    Private sURL As String = ""
    Private frName As String
    Private frUrl As String
    Private MacroFName As String = ""
    Private MName As String
    Private bLoginDone As Boolean = False
    Private bProcessPresent As Boolean = False
    ''' <summary>
    ''' intPid and processPid are both Integer, so unlike the window geometry properties there is no
    ''' narrowing when the value is set.
    ''' </summary>
    Private intPid As Integer = 0
    Private wHandle As Long
    Private IETSize As Long = 0
    Private m_strNote As String
    ''' <summary>
    ''' Each property below reads and writes one field directly, with no validation, trimming or
    ''' change notification. Setting Nothing on a string property stores Nothing, so even fields
    ''' that started as "" then return Nothing.
    ''' </summary>
    Public Property applicationName() As String
        Get
            Return appName
        End Get
        Set(ByVal Value As String)
            appName = Value
        End Set
    End Property
    Public Property frameName() As String
        Get
            Return frName
        End Get
        Set(ByVal Value As String)
            frName = Value
        End Set
    End Property
    Public Property frameURL() As String
        Get
            Return frUrl
        End Get
        Set(ByVal Value As String)
            frUrl = Value
        End Set
    End Property
    Public Property macroName() As String
        Get
            Return MName
        End Get
        Set(ByVal Value As String)
            MName = Value
        End Set
    End Property
    ''' <summary>
    ''' Because rTime starts at Date.MinValue, comparing regTime with Date.MinValue tells whether it
    ''' was ever set, unless that exact value was stored on purpose.
    ''' </summary>
    Public Property regTime() As Date
        Get
            Return rTime
        End Get
        Set(ByVal Value As Date)
            rTime = Value
        End Set
    End Property
    Public Property fileName() As String
        Get
            Return fname
        End Get
        Set(ByVal Value As String)
            fname = Value
        End Set
    End Property
    Public Property fileSize() As Long
        Get
            Return fsize
        End Get
        Set(ByVal Value As Long)
            fsize = Value
        End Set
    End Property
     Public Property fileMD5() As String
        Get
            Return fMD5
        End Get
        Set(ByVal Value As String)
            fMD5 = Value
        End Set
    End Property
    Public Property windowClassName() As String
        Get
            Return wClassName
        End Get
        Set(ByVal Value As String)
            wClassName = Value
        End Set
    End Property
	Public Property windowCaption() As String
        Get
            Return wCaption
        End Get
        Set(ByVal Value As String)
            wCaption = Value
        End Set
    End Property
    ''' <summary>
    ''' The position and size properties take and return Long but store into Integer fields. Under
    ''' the default overflow checking, a value outside the Integer range, such as 3000000000, raises
    ''' OverflowException when set.
    ''' </summary>
    Public Property windowXPosition() As Long
        Get
            ' The getter widens Integer to Long, which cannot fail, so only the setter can
            ' overflow. For example, setting -2147483648 is stored, while -2147483649 throws.
            Return wXPosition
        End Get
        Set(ByVal Value As Long)
            wXPosition = Value
        End Set
    End Property
    Public Property windowYPosition() As Long
        Get
            Return wYPosition
        End Get
        Set(ByVal Value As Long)
            wYPosition = Value
        End Set
    End Property
    Public Property windowXDim() As Long
        Get
            Return wXDim
        End Get
        Set(ByVal Value As Long)
            wXDim = Value
        End Set
    End Property
    Public Property windowYDim() As Long
        Get
            Return wYDim
        End Get
        Set(ByVal Value As Long)
            wYDim = Value
        End Set
    End Property
    ''' <summary>
    ''' windowXPositionPrev narrows from Long to Integer just as windowXPosition does, so any value
    ''' that fits one fits the other and can be copied across without error.
    ''' </summary>
    Public Property windowXPositionPrev() As Long
        Get
            Return wXPositionPrev
        End Get
        Set(ByVal Value As Long)
            wXPositionPrev = Value
        End Set
    End Property
    Public Property windowYPositionPrev() As Long
        Get
            Return wYPositionPrev
        End Get
        Set(ByVal Value As Long)
            wYPositionPrev = Value
        End Set
    End Property
    Public Property windowXDimPrev() As Long
        Get
            Return wXDimPrev
        End Get
        Set(ByVal Value As Long)
            wXDimPrev = Value
        End Set
    End Property
    Public Property windowYDimPrev() As Long
        Get
            Return wYDimPrev
        End Get
        Set(ByVal Value As Long)
            wYDimPrev = Value
        End Set
    End Property
	Public Property windowStatus() As Long
        Get
            Return wStatus
        End Get
        Set(ByVal Value As Long)
            wStatus = Value
        End Set
    End Property
    Public Property URL() As String
        Get
            Return sURL
        End Get
        Set(ByVal Value As String)
            sURL = Value
        End Set
    End Property
   Public Property MacroFileName() As String
        Get
            Return MacroFName
        End Get
        Set(ByVal Value As String)
            MacroFName = Value
        End Set
    End Property
    ''' <summary>
    ''' loginDone and processPresent start False and keep whatever was last set. Nothing here resets
    ''' them when other values, such as processPid, change.
    ''' </summary>
    Public Property loginDone() As Boolean
        Get
            Return bLoginDone
        End Get
        Set(ByVal Value As Boolean)
            bLoginDone = Value
        End Set
    End Property
    Public Property processPresent() As Boolean
        Get
            Return bProcessPresent
        End Get
        Set(ByVal Value As Boolean)
            bProcessPresent = Value
        End Set
    End Property
    Public Property processPid() As Integer
        Get
            Return intPid
        End Get
        Set(ByVal Value As Integer)
            intPid = Value
        End Set
    End Property
    ''' <summary>
    ''' windowHandle keeps the full Long range, unlike the position setters. A value above
    ''' Integer.MaxValue, such as 4294967296, is stored without overflow.
    ''' </summary>
    Public Property windowHandle() As Long
        Get
            Return wHandle
        End Get
        Set(ByVal Value As Long)
            wHandle = Value
        End Set
    End Property

    ''' <summary>
    ''' IEToolbarSize is stored as Long with no range check, so it accepts values the Integer-backed
    ''' geometry properties would reject.
    ''' </summary>
    Public Property IEToolbarSize() As Long
        Get
            Return IETSize
        End Get
        Set(ByVal Value As Long)
            IETSize = Value
        End Set
    End Property
    ''' <summary>
    ''' Note returns Nothing until set. Joining it with &amp; treats Nothing as an empty string, but
    ''' reading a member on it, such as Length, throws NullReferenceException.
    ''' </summary>
    Public Property Note() As String
        Get
            Return m_strNote
        End Get
        Set(ByVal Value As String)
            m_strNote = Value
        End Set
    End Property
End Class
