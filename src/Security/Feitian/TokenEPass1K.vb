'#############################################################################################  
'#  
'# FeitianTokenEP1K - Classe che incapsula la logica di interazione con il Token ePass 1K della  
'#                          Feitian Technologies.  
'#   
'#############################################################################################  
  
Imports System.Reflection  
Imports System.Diagnostics  
Imports Microsoft.Win32

Namespace Security.Feitian
    Public Class TokenEPass1K
        ''' <summary>
        ''' Used only by GuidIsPresent, which looks for this value as a subkey under CLSID in
        ''' HKEY_CLASSES_ROOT.
        ''' </summary>
        Private Const FEITIAN_GUID As String = "{0AA5300D-42FC-42A0-9487-357CCC060A7A}"

        ''' <summary>
        ''' Selector values passed straight to the ePass library calls below; EPAS_CHANGE_USER_PIN
        ''' is also the selector Login passes to VerifyPIN.
        ''' </summary>
        Private Const EPAS_ACCESS_USER As Integer = 1
        Private Const EPAS_OPEN_FIRST As Integer = 1
        Private Const EPAS_CHANGE_USER_PIN As Integer = 0
        Private Const EPAS_PROP_ACCESSINFO As Integer = 3
        Private Const SEPAS_PROP_ACCESS_PINCOUNTER As Integer = 2
        Private Const EPAS_VERIFY_USER_PIN As Integer = 0


        ''' <summary>
        ''' Compared against the low byte that ConvertErrorCode extracts from Err.Number, not
        ''' against the full COM error number.
        ''' </summary>
        Private Const FT_SUCCESS As Long = &H0 'no error
        Private Const FT_CANNOT_OPEN_DRIVER As Long = &H1 'cannot open driver
        Private Const FT_INVALID_DRVR_VERSION As Long = &H2
        Private Const FT_ACCESS_DENIED As Long = &H4 ' wrong password
        Private Const FT_UNIT_NOT_FOUND As Long = &H6
        Private Const FT_PIN_EXPIRED As Long = &HE 'password is expired
        Private Const FT_DEVICE_IN_USE As Long = &H15

        ''' <summary>
        ''' A single library object per instance, shared by every instance method; each method opens
        ''' the device and closes it again before returning, so no open session survives between
        ''' calls.
        ''' </summary>
        Private m_ePass As New EPASSMDLibFull.SePassClass
        ''' <summary>
        ''' Stays -1 until a device method runs. Afterwards it holds that method's own code, and the
        ''' numbers mean different things per method: 10 is "cannot open driver" in Open and Init
        ''' but "wrong PIN" in Login and ChangePIN.
        ''' </summary>
        Private m_errorCode As Int32 = -1

        Private m_isBusy As Boolean = False

        Public ReadOnly Property ErrorCode() As Int32
            Get
                Return Me.m_errorCode
            End Get

        End Property

        ''' <summary>
        ''' Sets the busy flag itself around the query, because GetPINCounterLeft never touches
        ''' m_isBusy; with the default argument the getter can block for roughly five seconds if the
        ''' device keeps failing to open.
        ''' </summary>
        Public ReadOnly Property RetryLeft() As Int32
            Get
                Me.m_isBusy = True
                Dim counter As Int32 = Me.GetPINCounterLeft()
                Me.m_isBusy = False
                Return counter
            End Get
        End Property

        ''' <summary>
        ''' Open, Init, Login and ChangePIN set this to True on entry and back to False on exit; the
        ''' setter lets callers change it freely, with no check.
        ''' </summary>
        Public Property IsBusy() As Boolean
            Get
                Return Me.m_isBusy
            End Get

            Set(ByVal value As Boolean)
                Me.m_isBusy = value
            End Set
        End Property

        ''' <summary>
        ''' A shared logger named after the declaring type, so every instance writes to the same log
        ''' category.
        ''' </summary>
        Private Shared ReadOnly log As log4net.ILog = _
        log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        ''' <summary>
        ''' Full path of the executable that AvviaDriver is expected to receive; PROCESSO_DRIVER
        ''' below is the same name without ".exe", the form GetProcessesByName expects.
        ''' </summary>
        Public Shared ReadOnly FileDriver As String = Environment.SystemDirectory + "\ep1k_certd.exe"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Touches no token state and does not set IsBusy; it only opens the browser.
        ''' </summary>
        Public Shared Sub Formatta()
            Belleno.IE.IEUtility.ApriBrowser(main.strInitTokenUrl)
        End Sub

        ''' <summary>
        ''' Reads the key read-only and only tests that it exists. If an exception is caught, the
        ''' function ends without a Return, so it yields the Boolean default, False.
        ''' </summary>
        Public Shared Function CheckDriverInstalled() As Boolean
            Try
                Dim result As Boolean = False
                Dim regroot As RegistryKey = Registry.LocalMachine
                Dim regSubKey As RegistryKey = regroot.OpenSubKey("SOFTWARE\Microsoft\Cryptography\Calais\Readers\FT VR1000 0\", False)
                If (Not (regSubKey) Is Nothing) Then
                    result = True
                    regSubKey.Close()
                    regSubKey = Nothing
                End If
                Return result
            Catch ex As Exception
                log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            End Try
        End Function

        Public Const PROCESSO_DRIVER As String = "ep1k_certd"

        ''' <summary>
        ''' Returns Nothing when no process matches or an exception is caught. When several match,
        ''' the first array element is returned, with no particular order implied.
        ''' </summary>
        Public Shared Function DriverTokenAvviato(ByVal strNomeProcesso As String) As Process
            Dim processoTrovato As Process = Nothing
            Try
                Dim processi() As Process = Process.GetProcessesByName(strNomeProcesso)

                'Cerco tutti i processi che hanno questo nome (teoricamente c'e' solo il processo avviato dal driver della feitarian, che e' ep1k_certd.exe)  
                If processi.Length = 0 Then
                    log.Error("Il processo ep1k_certd non era avviato")
                    processoTrovato = Nothing
                ElseIf processi.Length = 1 Then
                    log.Debug("Il processo ep1k_certd è avviato")
                    processoTrovato = processi(0)
                ElseIf processi.Length > 0 Then
                    log.Error("I processi che identificano ep1k_certd sono più di uno")
                    processoTrovato = processi(0)
                End If
            Catch ex As Exception
                log.Error("#6# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            End Try
            Return processoTrovato
        End Function

        ''' <summary>
        ''' Starts the executable hidden with the "-r -s" arguments and does not wait for it to
        ''' exit. True only means Process.Start handed back a Process object.
        ''' </summary>
        Public Shared Function AvviaDriver(ByVal strDriver As String) As Boolean
            Dim esitoAvvioProcesso As Boolean = False
            Try
                Dim startInfo As New System.Diagnostics.ProcessStartInfo
                startInfo.FileName = strDriver
                startInfo.CreateNoWindow = True
                startInfo.Arguments = "-r -s"
                Dim procTokenDriver As Process = System.Diagnostics.Process.Start(startInfo)
                If procTokenDriver Is Nothing Then
                    log.Error("Non sono riuscito ad avviare il processo")
                    esitoAvvioProcesso = False
                Else
                    log.Debug("Processo avviato")
                    procTokenDriver = Nothing
                    esitoAvvioProcesso = True
                End If
            Catch ex As Exception
                log.Error("#7# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
                ' The jump only skips to the Return, so any exception yields the initial False.
                GoTo Exit_Function
            End Try

Exit_Function:

            Return esitoAvvioProcesso
        End Function

        ''' <summary>
        ''' Checks that the token can be opened, then closes it at once. Driver-version and
        ''' device-in-use results still return True here (with ErrorCode 20 or 40), unlike Init.
        ''' </summary>
        Public Function Open() As Boolean

            Me.m_isBusy = True

            Dim lsDummy As String = ""

            Dim esitoRitorno As Long
            Dim esito As Boolean

            ' Library failures surface as COM errors, so execution continues past each call and
            ' the outcome is read afterwards from Err.Number via ConvertErrorCode.
            On Error Resume Next

            ' Clearing before each library call matters: ConvertErrorCode reads whatever
            ' Err.Number holds, so a stale error would be misread as this call's result.
            Err.Clear()

            Me.m_ePass.OpenDevice(EPAS_ACCESS_USER, lsDummy)
            esitoRitorno = Me.ConvertErrorCode()

            If esitoRitorno = FT_SUCCESS Then
                Me.m_errorCode = 0
                esito = True
            Else

                If esitoRitorno = FT_CANNOT_OPEN_DRIVER Then
                    log.Error("#1# Impossibile aprire il driver.")
                    '#1#

                    Me.m_errorCode = 10
                    esito = False
                ElseIf esitoRitorno = FT_INVALID_DRVR_VERSION Then
                    log.Error("#2# Versione driver errata.")
                    '#2#

                    Me.m_errorCode = 20
                    esito = True
                ElseIf esitoRitorno = FT_UNIT_NOT_FOUND Then
                    log.Debug("#3# Nessun token trovato.")
                    '#3#

                    Me.m_errorCode = 30
                    esito = False
                ElseIf esitoRitorno = FT_DEVICE_IN_USE Then
                    log.Info("#4# Il token è già in uso da un altro programma.")
                    '#4#

                    Me.m_errorCode = 40
                    esito = True
                Else
                    log.Error("#5# Errore sconosciuto - esito: " + esitoRitorno.ToString)
                    '#5#

                    Me.m_errorCode = 50
                    esito = False
                End If

            End If

            ' Clears any error left by the open so CloseDevice runs unconditionally and the busy
            ' flag is always reset.
            Err.Clear()

            Me.m_ePass.CloseDevice()

            Me.m_isBusy = False

            Return esito

        End Function

        ''' <summary>
        ''' Same open-and-close probe as Open, but every non-success code returns False. When
        ''' main.myToken is Nothing, the device is never touched and ErrorCode keeps its previous
        ''' value.
        ''' </summary>
        Public Function Init() As Boolean

            Me.m_isBusy = True

            Dim esito As Boolean

            If (main.myToken Is Nothing) = False Then
                Dim lsDummy As String = ""

                Dim esitoRitorno As Long

                On Error Resume Next

                Err.Clear()

                Me.m_ePass.OpenDevice(EPAS_ACCESS_USER, lsDummy)
                esitoRitorno = Me.ConvertErrorCode()

                If esitoRitorno = FT_SUCCESS Then
                    Me.m_errorCode = 0
                    esito = True
                Else

                    If esitoRitorno = FT_CANNOT_OPEN_DRIVER Then
                        log.Error("#6# Impossibile aprire il driver.")
                        '#6#

                        Me.m_errorCode = 10
                        esito = False
                    ElseIf esitoRitorno = FT_INVALID_DRVR_VERSION Then
                        log.Error("#7# Versione driver errata.")
                        '#7#

                        Me.m_errorCode = 20
                        esito = False
                    ElseIf esitoRitorno = FT_UNIT_NOT_FOUND Then
                        log.Debug("#8# Nessun token trovato.")
                        '#8#

                        Me.m_errorCode = 30
                        esito = False
                    ElseIf esitoRitorno = FT_DEVICE_IN_USE Then
                        log.Error("#9# Il token è già in uso da un altro programma.")
                        '#9#

                        Me.m_errorCode = 40
                        esito = False
                    Else
                        log.Error("#10# Errore sconosciuto - esito: " + esitoRitorno.ToString)
                        '#10#

                        Me.m_errorCode = 50
                        esito = False
                    End If

                End If

                Err.Clear()

                Me.m_ePass.CloseDevice()

            Else
                esito = False
            End If

            Me.m_isBusy = False

            Return esito

        End Function

        ''' <summary>
        ''' Opens the device, verifies the PIN and, only if verification succeeds, calls
        ''' SetAccessInfo before closing. Any open failure is reported as 40 whatever its cause, and
        ''' the wait cursor is restored on every path.
        ''' </summary>
        Public Function Login(ByVal pin As String) As Boolean

            Me.m_isBusy = True

            On Error Resume Next
            Cursor.Current = Cursors.WaitCursor

            Dim lsDummy As String = ""

            Dim esitoRitorno As Long
            Dim esito As Boolean = True

            Err.Clear()

            Me.m_ePass.OpenDevice(EPAS_ACCESS_USER, lsDummy)
            esitoRitorno = Me.ConvertErrorCode()

            If esitoRitorno = FT_SUCCESS Then
                Me.m_errorCode = 0

                Err.Clear()

                Me.m_ePass.VerifyPIN(EPAS_CHANGE_USER_PIN, pin)
                esitoRitorno = Me.ConvertErrorCode()

                If esitoRitorno = FT_SUCCESS Then
                    Me.m_errorCode = 0

                    ' Runs under On Error Resume Next and its result is never read, so a failure
                    ' here does not change the True return.
                    Me.m_ePass.SetAccessInfo(EPAS_PROP_ACCESSINFO, EPAS_ACCESS_USER, EPAS_ACCESS_USER, 10, 10)

                    esito = True

                ElseIf esitoRitorno = FT_ACCESS_DENIED Then
                    ' A rejected PIN equal to main.DEFAULT_PIN is not logged, but ErrorCode and
                    ' the False result are still set as for any wrong PIN.
                    If pin.Equals(main.DEFAULT_PIN) = False Then
                        log.Error("#11# PIN Errato.")
                        '#11#
                    End If

                    Me.m_errorCode = 10
                    esito = False
                ElseIf esitoRitorno = FT_PIN_EXPIRED Then
                    log.Error("#12# Il Pin è scaduto.")
                    '#12#

                    Me.m_errorCode = 20
                    esito = False
                Else
                    log.Error("#13# Errore sconosciuto - esito: " + esitoRitorno.ToString)
                    '#13#

                    Me.m_errorCode = 30
                    esito = False
                End If

            Else
                log.Error("#14# Token occupato.")
                '#14#

                Me.m_errorCode = 40
                esito = False
            End If

            Err.Clear()

            Me.m_ePass.CloseDevice()

            Cursor.Current = Cursors.Default

            Me.m_isBusy = False

            Return esito

        End Function

        ''' <summary>
        ''' Same flow and ErrorCode numbering as Login, with ChangeCode in place of VerifyPIN;
        ''' SetAccessInfo is called only after a successful change.
        ''' </summary>
        Public Function ChangePIN(ByVal oldPin As String, ByVal newPin As String) As Boolean

            Me.m_isBusy = True

            On Error Resume Next
            Cursor.Current = Cursors.WaitCursor

            Dim lsDummy As String = ""
            Dim esitoRitorno As Long
            Dim esito As Boolean = True

            Err.Clear()

            Me.m_ePass.OpenDevice(EPAS_ACCESS_USER, lsDummy)
            esitoRitorno = Me.ConvertErrorCode()

            If esitoRitorno = FT_SUCCESS Then

                Err.Clear()

                Me.m_ePass.ChangeCode(EPAS_CHANGE_USER_PIN, oldPin, newPin)
                esitoRitorno = Me.ConvertErrorCode()

                If esitoRitorno = FT_SUCCESS Then
                    log.Debug("Pin modificato correttamente.")
                    Me.m_errorCode = 0

                    Me.m_ePass.SetAccessInfo(EPAS_PROP_ACCESSINFO, EPAS_ACCESS_USER, EPAS_ACCESS_USER, 10, 10)

                    esito = True

                ElseIf esitoRitorno = FT_ACCESS_DENIED Then
                    log.Error("#15# PIN Errato.")
                    '#15#

                    Me.m_errorCode = 10
                    esito = False
                ElseIf esitoRitorno = FT_PIN_EXPIRED Then
                    log.Error("#16# Il Pin è scaduto.")
                    '#16#

                    Me.m_errorCode = 20
                    esito = False
                Else
                    log.Error("#17# Errore sconosciuto - esito: " + esitoRitorno.ToString)
                    '#17#

                    Me.m_errorCode = 30
                    esito = False
                End If

            Else
                log.Error("#18# Token occupato.")
                '#18#

                Me.m_errorCode = 40
                esito = False
            End If

            Err.Clear()

            Me.m_ePass.CloseDevice()

            Cursor.Current = Cursors.Default

            Me.m_isBusy = False

            Return esito

        End Function

        ''' <summary>
        ''' On success it returns the counter. If no token is found, ErrorCode is set to the raw
        ''' code 6 and the default 0 is returned. Any other open failure logs, closes the device and
        ''' calls itself again after a pause, up to tentativi times; then ErrorCode is 40 (token
        ''' busy, as in Login) and the default 0 is returned.
        ''' </summary>
        Private Function GetPINCounterLeft(Optional ByVal tentativi As Integer = 10) As Int32
            On Error Resume Next

            Dim lsDummy As String = ""

            Dim esitoRitorno As Long

            Err.Clear()

            Me.m_ePass.OpenDevice(EPAS_ACCESS_USER, lsDummy)
            esitoRitorno = Me.ConvertErrorCode()

            If esitoRitorno = FT_SUCCESS Then

                Err.Clear()

                ' The library value is read into a signed byte and converted through its text
                ' form, so for example -1 becomes "-1" and then the Int32 -1.
                Dim value As SByte = Me.m_ePass.GetIntProperty(EPAS_PROP_ACCESSINFO, SEPAS_PROP_ACCESS_PINCOUNTER, EPAS_VERIFY_USER_PIN)
                GetPINCounterLeft = Int32.Parse(value.ToString())

                ' On success ErrorCode is left as it was, so it can still show a code from an
                ' earlier call.
                Me.m_ePass.CloseDevice()

            ElseIf esitoRitorno = FT_UNIT_NOT_FOUND Then
                ' Stores the raw code (6), not one of the 10–50 values the other methods use.
                Me.m_errorCode = esitoRitorno
                Me.m_ePass.CloseDevice()

            ElseIf tentativi > 0 Then
                log.Error("#19# Token occupato.")
                '#19#

                Me.m_ePass.CloseDevice()
                System.Threading.Thread.Sleep(500)
                GetPINCounterLeft = Me.GetPINCounterLeft(tentativi - 1)
            Else
                Me.m_errorCode = 40
                Me.m_ePass.CloseDevice()
            End If

        End Function

        ''' <summary>
        ''' Keeps only the last two hex digits of the error number, for example &amp;H80040006 gives
        ''' "80040006", then "06", then 6, which is FT_UNIT_NOT_FOUND. When no error is pending, Hex
        ''' gives "0", which converts to 0 (FT_SUCCESS). Errors that share a low byte map to the
        ''' same code.
        ''' </summary>
        Private Function ConvertErrorCode() As Byte
            Dim hexCode As String = Hex(Err.Number)

            Return Val("&H" & Right(hexCode, 2))

        End Function

        ''' <summary>
        ''' A catch that does not return makes the function yield False. The opened subkey is
        ''' dropped by setting the variable to Nothing, without calling Close.
        ''' </summary>
        Private Function GuidIsPresent() As Boolean

            Try
                Dim result As Boolean
                Dim regRoot As RegistryKey = Registry.ClassesRoot

                '  Inserisce la chiave del Guid all'interno del path della ricerca.  
                Dim strSubKey As String = "CLSID\" + FEITIAN_GUID
                regRoot = regRoot.OpenSubKey(strSubKey, False)

                If Not regRoot Is Nothing Then
                    result = True
                Else
                    result = False
                End If
                regRoot = Nothing
                Return result
            Catch ex As Exception
                log.Error("#20# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            End Try
        End Function
    End Class

End Namespace
