Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ws_ProvisioningBelleno
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AttivazioneSoap", [Namespace]:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione")>  _
    Partial Public Class Attivazione
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion delegate per operation. Each is Nothing until that operation's
        ''' first XxxAsync call, then reused for every later call. Concurrent calls of the same
        ''' operation share the delegate and are told apart only by their userState.
        ''' </summary>
        Private VerificaCodiceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by VerificaEmailRifAsync on its first run with
        ''' OnVerificaEmailRifOperationCompleted, then handed to InvokeAsync on that call and on
        ''' every later one.
        ''' </summary>
        Private VerificaEmailRifOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by RegistraAnagraficaAsync the first time it runs. It stays Nothing while callers
        ''' use only RegistraAnagrafica or the BeginRegistraAnagrafica and EndRegistraAnagrafica
        ''' pair, because those paths never read it.
        ''' </summary>
        Private RegistraAnagraficaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for RecuperaAnagraficaAsync, pointed at
        ''' OnRecuperaAnagraficaOperationCompleted on first use and reused afterwards.
        ''' </summary>
        Private RecuperaAnagraficaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Read only by the two AttivaCodiceAsync overloads. The blocking and Begin/End forms of
        ''' AttivaCodice leave it untouched.
        ''' </summary>
        Private AttivaCodiceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for GeneraProductActivationKeyAsync, bound to
        ''' OnGeneraProductActivationKeyOperationCompleted the first time that method runs.
        ''' </summary>
        Private GeneraProductActivationKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Assigned by SaveChacheAsync on first use. Its target is the only place that raises
        ''' SaveChacheCompleted.
        ''' </summary>
        Private SaveChacheOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Once created, this delegate is shared by every LoadChacheCLPAKAsync call on this
        ''' instance. Each call's own userState is what tells their completions apart.
        ''' </summary>
        Private LoadChacheCLPAKOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' DELChacheEmailAsync assigns this once and afterwards only reads it.
        ''' </summary>
        Private DELChacheEmailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Kept separate from the LoadChacheCLPAK delegate, so the two operations raise different
        ''' events even though both return ChacheAttivazione.
        ''' </summary>
        Private LoadChacheCLEmailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for SendEmailPAKAsync, created on first use and pointing at
        ''' OnSendEmailPAKOperationCompleted.
        ''' </summary>
        Private SendEmailPAKOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by InviaCredenzialiAsync the first time it runs, and used to route its completions
        ''' to OnInviaCredenzialiOperationCompleted.
        ''' </summary>
        Private InviaCredenzialiOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' InviaCLfromChacheAsync takes the same parameter list as InviaCredenzialiAsync. This
        ''' separate delegate keeps its completions on InviaCLfromChacheCompleted.
        ''' </summary>
        Private InviaCLfromChacheOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Created by CompletAttivazioneAsync on first use. It remains Nothing for an instance that
        ''' calls only CompletAttivazione or its Begin/End pair.
        ''' </summary>
        Private CompletAttivazioneOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for InviaAttivazioneCompletaAsync, bound once to
        ''' OnInviaAttivazioneCompletaOperationCompleted.
        ''' </summary>
        Private InviaAttivazioneCompletaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for findIDCLIbyCLAsync, assigned the first time that method runs.
        ''' </summary>
        Private findIDCLIbyCLOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for getEmailRIFAsync, assigned on first use and reused for every
        ''' later call.
        ''' </summary>
        Private getEmailRIFOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by AggiornaUtenzaAsync on first use and pointing at
        ''' OnAggiornaUtenzaOperationCompleted.
        ''' </summary>
        Private AggiornaUtenzaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for ResetOrdineAsync. Like the other delegates it holds no per-call
        ''' data, so overlapping calls can share it.
        ''' </summary>
        Private ResetOrdineOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor has turned default credentials on for a local address.
        ''' Any explicit set of UseDefaultCredentials, or a non-local starting address, makes it
        ''' True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Takes its starting address from the application settings. It then decides, once, whether
        ''' later Url changes are still allowed to clear default credentials by themselves.
        ''' </summary>
        Public Sub New()
            ' The base constructor has to run first, because the assignments below write state
            ' that lives in the base class.
            MyBase.New
            ' This goes through the shadowed Url property, so the setter's credential check runs
            ' here as well.
            Me.Url = Global.Belleno.My.MySettings.Default.Belleno_ws_ProvisioningBelleno_Attivazione
            ' For the fixed https address above the host is not localhost, so the Else branch
            ' runs, and default credentials stay at the base class setting.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigned through the shadowed property, which also sets the flag to True. The
                ' next line must come after it and set the flag back to False; otherwise a later
                ' move to a remote Url would never turn these automatic credentials off.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote starting address is treated as an explicit choice. Later Url changes
                ' then never alter UseDefaultCredentials on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This property uses Shadows, not Overrides, so the credential bookkeeping runs only when
        ''' Url is set through a variable typed as Attivazione. Setting it through a
        ''' SoapHttpClientProtocol or other base-typed reference goes straight to the base property
        ''' and skips the check above.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading has no side effects. It returns the base value, so a read through a
                ' base-typed reference gives the same address.
                Return MyBase.Url
            End Get
            Set
                ' Credentials are switched off only when all three tests pass: the current address
                ' is local, default credentials were turned on by the constructor rather than by a
                ' caller, and the new address is not local. Example: going from localhost on port
                ' 8080 to a remote https address clears them. Going between two local ports, or
                ' any change made after a caller set UseDefaultCredentials, leaves them as they
                ' are.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property and not the shadowed one, because the shadowed
                    ' setter would mark the choice as explicit. Moving back to a local address
                    ' later does not turn the credentials on again, since no branch of this setter
                    ' ever sets them to True.
                    MyBase.UseDefaultCredentials = false
                End If
                ' This assignment has to come after the check, because the check reads the
                ' previous address from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also Shadows: the flag below is recorded only when the property is set through an
        ''' Attivazione-typed reference.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value directly, so it reports the setting whether it was made
                ' through this property or through a base-typed reference.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written before the flag is set. Both steps run on every set,
                ' even when the new value equals the old one.
                MyBase.UseDefaultCredentials = value
                ' Once a caller sets this, True or False, later Url changes never touch the
                ' credentials again for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' These events are raised only for XxxAsync calls; blocking and Begin/End calls never
        ''' raise them. VB backs each event with a hidden field named after the event plus "Event",
        ''' and the OnXxx methods test that field before raising.
        ''' </summary>
        Public Event VerificaCodiceCompleted As VerificaCodiceCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnVerificaEmailRifOperationCompleted with this proxy as sender, and only if
        ''' a handler is attached when the call completes.
        ''' </summary>
        Public Event VerificaEmailRifCompleted As VerificaEmailRifCompletedEventHandler
        
        ''' <summary>
        ''' Raised once for each completed RegistraAnagraficaAsync call, including calls that failed
        ''' or were cancelled.
        ''' </summary>
        Public Event RegistraAnagraficaCompleted As RegistraAnagraficaCompletedEventHandler
        
        ''' <summary>
        ''' Handlers attached after a RecuperaAnagraficaAsync call has completed do not see that
        ''' call's result; the handler test is made at completion time.
        ''' </summary>
        Public Event RecuperaAnagraficaCompleted As RecuperaAnagraficaCompletedEventHandler
        
        ''' <summary>
        ''' Carries the Integer reply of AttivaCodiceAsync inside AttivaCodiceCompletedEventArgs,
        ''' along with any error and the caller's userState.
        ''' </summary>
        Public Event AttivaCodiceCompleted As AttivaCodiceCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGeneraProductActivationKeyOperationCompleted for calls started through
        ''' GeneraProductActivationKeyAsync only.
        ''' </summary>
        Public Event GeneraProductActivationKeyCompleted As GeneraProductActivationKeyCompletedEventHandler
        
        ''' <summary>
        ''' Reports completions of SaveChacheAsync. The Boolean reply reaches handlers inside
        ''' SaveChacheCompletedEventArgs.
        ''' </summary>
        Public Event SaveChacheCompleted As SaveChacheCompletedEventHandler
        
        ''' <summary>
        ''' Used only by LoadChacheCLPAKAsync. LoadChacheCLEmailAsync has its own event even though
        ''' the result type is the same.
        ''' </summary>
        Public Event LoadChacheCLPAKCompleted As LoadChacheCLPAKCompletedEventHandler
        
        ''' <summary>
        ''' Raised for DELChacheEmailAsync completions, with the caller's userState passed through
        ''' unchanged.
        ''' </summary>
        Public Event DELChacheEmailCompleted As DELChacheEmailCompletedEventHandler
        
        ''' <summary>
        ''' Raised for LoadChacheCLEmailAsync completions, separately from LoadChacheCLPAKCompleted.
        ''' </summary>
        Public Event LoadChacheCLEmailCompleted As LoadChacheCLEmailCompletedEventHandler
        
        ''' <summary>
        ''' Reports SendEmailPAKAsync completions. A failed call still raises it, with Error set.
        ''' </summary>
        Public Event SendEmailPAKCompleted As SendEmailPAKCompletedEventHandler
        
        ''' <summary>
        ''' Raised for InviaCredenzialiAsync completions only. InviaCLfromChacheAsync, although it
        ''' has the same parameters, raises its own event.
        ''' </summary>
        Public Event InviaCredenzialiCompleted As InviaCredenzialiCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnInviaCLfromChacheOperationCompleted when an InviaCLfromChacheAsync call
        ''' completes.
        ''' </summary>
        Public Event InviaCLfromChacheCompleted As InviaCLfromChacheCompletedEventHandler
        
        ''' <summary>
        ''' Reports the Boolean outcome of CompletAttivazioneAsync calls through
        ''' CompletAttivazioneCompletedEventArgs.
        ''' </summary>
        Public Event CompletAttivazioneCompleted As CompletAttivazioneCompletedEventHandler
        
        ''' <summary>
        ''' Raised when an InviaAttivazioneCompletaAsync call completes, whether it succeeded,
        ''' failed or was cancelled.
        ''' </summary>
        Public Event InviaAttivazioneCompletaCompleted As InviaAttivazioneCompletaCompletedEventHandler
        
        ''' <summary>
        ''' Raised for findIDCLIbyCLAsync completions. The lower-case first letter is kept from the
        ''' operation name.
        ''' </summary>
        Public Event findIDCLIbyCLCompleted As findIDCLIbyCLCompletedEventHandler
        
        ''' <summary>
        ''' Raised for getEmailRIFAsync completions, with the String reply inside
        ''' getEmailRIFCompletedEventArgs.
        ''' </summary>
        Public Event getEmailRIFCompleted As getEmailRIFCompletedEventHandler
        
        ''' <summary>
        ''' Raised when an AggiornaUtenzaAsync call completes.
        ''' </summary>
        Public Event AggiornaUtenzaCompleted As AggiornaUtenzaCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a ResetOrdineAsync call completes. This is the last event of the set, and it
        ''' follows the same pattern as the others.
        ''' </summary>
        Public Event ResetOrdineCompleted As ResetOrdineCompletedEventHandler
        
        ''' <summary>
        ''' The string passed to Invoke must equal this method's name. The base class looks up this
        ''' method to read the SOAP action, namespaces and wrapped parameter layout from the
        ''' attribute above, so renaming the method alone breaks the call. Arguments are sent in
        ''' array order and must match the service's parameter order. A SOAP fault from the server
        ''' surfaces here as SoapException, and a transport failure as WebException.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/VerificaCodice", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaCodice(ByVal CodiceLicenza As String) As VericaCodiceResult
            ' results(0) holds the return value. CType throws InvalidCastException if the response
            ' deserialises to a different type.
            Dim results() As Object = Me.Invoke("VerificaCodice", New Object() {CodiceLicenza})
            Return CType(results(0),VericaCodiceResult)
        End Function
        
        ''' <summary>
        ''' asyncState comes back through IAsyncResult.AsyncState. The callback runs when the call
        ''' ends, which is not necessarily on the calling thread.
        ''' </summary>
        Public Function BeginVerificaCodice(ByVal CodiceLicenza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke returns without waiting. The reply, or the exception from a failed call,
            ' can be obtained only by passing the returned IAsyncResult to EndVerificaCodice.
            Return Me.BeginInvoke("VerificaCodice", New Object() {CodiceLicenza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the call ends if it has not already ended, and rethrows any exception the
        ''' call raised. The argument must be the IAsyncResult returned by BeginVerificaCodice.
        ''' </summary>
        Public Function EndVerificaCodice(ByVal asyncResult As System.IAsyncResult) As VericaCodiceResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),VericaCodiceResult)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the completion handler sees Nothing in UserState and has
        ''' no object to tell this call apart from others.
        ''' </summary>
        Public Overloads Sub VerificaCodiceAsync(ByVal CodiceLicenza As String)
            ' Both overloads end in the two-argument form, so the lazy creation of the delegate
            ' lives in one place.
            Me.VerificaCodiceAsync(CodiceLicenza, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState identifies the pending call. CancelAsync uses it to find the call, and it is
        ''' handed back unchanged in the completion args.
        ''' </summary>
        Public Overloads Sub VerificaCodiceAsync(ByVal CodiceLicenza As String, ByVal userState As Object)
            ' The delegate is created on first use, so an instance that never makes event-based
            ' calls allocates none.
            If (Me.VerificaCodiceOperationCompleted Is Nothing) Then
                Me.VerificaCodiceOperationCompleted = AddressOf Me.OnVerificaCodiceOperationCompleted
            End If
            ' Calls that are pending at the same time need distinct userState objects. The base
            ' class rejects a non-Nothing userState that another pending call on this instance is
            ' already using.
            Me.InvokeAsync("VerificaCodice", New Object() {CodiceLicenza}, Me.VerificaCodiceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs on the context captured when VerificaCodiceAsync was called, so in Windows
        ''' Forms a call started on the UI thread completes on the UI thread. With no handler
        ''' attached, the result and any error are dropped without notice.
        ''' </summary>
        Private Sub OnVerificaCodiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificaCodiceCompletedEvent) Is Nothing) Then
                ' InvokeAsync posts InvokeCompletedEventArgs to this callback, which is why the
                ' cast is made without a type test.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Any error or cancellation travels inside these args; nothing is thrown here.
                ' Results is passed whole, and the args class takes the first element.
                RaiseEvent VerificaCodiceCompleted(Me, New VerificaCodiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The argument goes out as a child element named email. The request is wrapped and literal
        ''' and no XmlElement attribute renames the parameter, so its name is the wire name, and
        ''' renaming the parameter changes the request the service sees.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/VerificaEmailRif", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificaEmailRif(ByVal email As String) As VericaEmailResult
            ' The array has one element, in the position of the service's single parameter.
            Dim results() As Object = Me.Invoke("VerificaEmailRif", New Object() {email})
            Return CType(results(0),VericaEmailResult)
        End Function
        
        ''' <summary>
        ''' The message layout comes from the attributed VerificaEmailRif method, found through the
        ''' name string, and not from this method. Its parameter names therefore never reach the
        ''' wire; only the order of the array matters.
        ''' </summary>
        Public Function BeginVerificaEmailRif(ByVal email As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VerificaEmailRif", New Object() {email}, callback, asyncState)
        End Function
        
        Public Function EndVerificaEmailRif(ByVal asyncResult As System.IAsyncResult) As VericaEmailResult
            ' Nothing in this method checks which Begin call produced asyncResult. A mismatch can
            ' surface only as an InvalidCastException from the cast below.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),VericaEmailResult)
        End Function
        
        Public Overloads Sub VerificaEmailRifAsync(ByVal email As String)
            Me.VerificaEmailRifAsync(email, Nothing)
        End Sub
        
        Public Overloads Sub VerificaEmailRifAsync(ByVal email As String, ByVal userState As Object)
            If (Me.VerificaEmailRifOperationCompleted Is Nothing) Then
                Me.VerificaEmailRifOperationCompleted = AddressOf Me.OnVerificaEmailRifOperationCompleted
            End If
            ' Matches the blocking call in its name string and one-element array, and adds the
            ' cached delegate and the caller's userState.
            Me.InvokeAsync("VerificaEmailRif", New Object() {email}, Me.VerificaEmailRifOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificaEmailRifOperationCompleted(ByVal arg As Object)
            ' This test skips building the args object when no handler is attached. RaiseEvent
            ' would already do nothing when there are no handlers.
            If (Not (Me.VerificaEmailRifCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised even when the call failed or was cancelled, so handlers
                ' should check Error and Cancelled before they read the VericaEmailResult.
                RaiseEvent VerificaEmailRifCompleted(Me, New VerificaEmailRifCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Six values go out in this order: Nome, Cognome, email, IDPARTNER, prefissologin,
        ''' nomedistributore. Here IDPARTNER is an Integer, unlike the String idpartner taken by
        ''' InviaCredenziali, InviaCLfromChache and InviaAttivazioneCompleta.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/RegistraAnagrafica", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegistraAnagrafica(ByVal Nome As String, ByVal Cognome As String, ByVal email As String, ByVal IDPARTNER As Integer, ByVal prefissologin As String, ByVal nomedistributore As String) As RegistazioneResult
            ' Five of the six entries are Strings. Swapping two of them compiles without complaint
            ' and sends each value under the other's element name, for example Nome's value as
            ' Cognome.
            Dim results() As Object = Me.Invoke("RegistraAnagrafica", New Object() {Nome, Cognome, email, IDPARTNER, prefissologin, nomedistributore})
            Return CType(results(0),RegistazioneResult)
        End Function
        
        ''' <summary>
        ''' Takes the same six values, then callback and asyncState. The last two are never sent;
        ''' the base class uses them only to report completion.
        ''' </summary>
        Public Function BeginRegistraAnagrafica(ByVal Nome As String, ByVal Cognome As String, ByVal email As String, ByVal IDPARTNER As Integer, ByVal prefissologin As String, ByVal nomedistributore As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RegistraAnagrafica", New Object() {Nome, Cognome, email, IDPARTNER, prefissologin, nomedistributore}, callback, asyncState)
        End Function
        
        Public Function EndRegistraAnagrafica(ByVal asyncResult As System.IAsyncResult) As RegistazioneResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result type is the same RegistazioneResult that RecuperaAnagrafica returns, so
            ' the same code can read either reply.
            Return CType(results(0),RegistazioneResult)
        End Function
        
        Public Overloads Sub RegistraAnagraficaAsync(ByVal Nome As String, ByVal Cognome As String, ByVal email As String, ByVal IDPARTNER As Integer, ByVal prefissologin As String, ByVal nomedistributore As String)
            Me.RegistraAnagraficaAsync(Nome, Cognome, email, IDPARTNER, prefissologin, nomedistributore, Nothing)
        End Sub
        
        ''' <summary>
        ''' With Option Strict Off, a caller may pass a String for IDPARTNER and VB converts it to
        ''' Integer at the call site. A value such as "12a" throws InvalidCastException there,
        ''' before any request is started.
        ''' </summary>
        Public Overloads Sub RegistraAnagraficaAsync(ByVal Nome As String, ByVal Cognome As String, ByVal email As String, ByVal IDPARTNER As Integer, ByVal prefissologin As String, ByVal nomedistributore As String, ByVal userState As Object)
            If (Me.RegistraAnagraficaOperationCompleted Is Nothing) Then
                Me.RegistraAnagraficaOperationCompleted = AddressOf Me.OnRegistraAnagraficaOperationCompleted
            End If
            Me.InvokeAsync("RegistraAnagrafica", New Object() {Nome, Cognome, email, IDPARTNER, prefissologin, nomedistributore}, Me.RegistraAnagraficaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegistraAnagraficaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegistraAnagraficaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegistraAnagraficaCompleted(Me, New RegistraAnagraficaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The one String goes out under the element name emailrif, all in lower case. XML names
        ''' are case-sensitive, so this element is distinct from EmailRif in LoadChacheCLEmail and
        ''' emailRif in ResetOrdine.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/RecuperaAnagrafica", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecuperaAnagrafica(ByVal emailrif As String) As RegistazioneResult
            Dim results() As Object = Me.Invoke("RecuperaAnagrafica", New Object() {emailrif})
            Return CType(results(0),RegistazioneResult)
        End Function
        
        Public Function BeginRecuperaAnagrafica(ByVal emailrif As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RecuperaAnagrafica", New Object() {emailrif}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndRecuperaAnagrafica and EndRegistraAnagrafica return the same type, so the cast below
        ''' cannot tell which Begin call produced asyncResult. Keep each IAsyncResult paired with
        ''' its own End method.
        ''' </summary>
        Public Function EndRecuperaAnagrafica(ByVal asyncResult As System.IAsyncResult) As RegistazioneResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),RegistazioneResult)
        End Function
        
        ''' <summary>
        ''' With Nothing as userState, several of these calls can be pending at once, but
        ''' CancelAsync cannot pick out any one of them.
        ''' </summary>
        Public Overloads Sub RecuperaAnagraficaAsync(ByVal emailrif As String)
            Me.RecuperaAnagraficaAsync(emailrif, Nothing)
        End Sub
        
        Public Overloads Sub RecuperaAnagraficaAsync(ByVal emailrif As String, ByVal userState As Object)
            If (Me.RecuperaAnagraficaOperationCompleted Is Nothing) Then
                Me.RecuperaAnagraficaOperationCompleted = AddressOf Me.OnRecuperaAnagraficaOperationCompleted
            End If
            Me.InvokeAsync("RecuperaAnagrafica", New Object() {emailrif}, Me.RecuperaAnagraficaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecuperaAnagraficaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecuperaAnagraficaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Runs once per completed RecuperaAnagraficaAsync call. The result is carried in
                ' RecuperaAnagraficaCompletedEventArgs and nowhere else on this path.
                RaiseEvent RecuperaAnagraficaCompleted(Me, New RecuperaAnagraficaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Five values in order: cl, idcliente, idpartner, emailrif, idtipopag. Three of them are
        ''' Integers, so swapping idcliente with idpartner or idtipopag still compiles and sends the
        ''' numbers under the wrong elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/AttivaCodice", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaCodice(ByVal cl As String, ByVal idcliente As Integer, ByVal idpartner As Integer, ByVal emailrif As String, ByVal idtipopag As Integer) As Integer
            Dim results() As Object = Me.Invoke("AttivaCodice", New Object() {cl, idcliente, idpartner, emailrif, idtipopag})
            ' Integer results are unboxed by CType. On the event-based path the same value is read
            ' from the completion args.
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginAttivaCodice(ByVal cl As String, ByVal idcliente As Integer, ByVal idpartner As Integer, ByVal emailrif As String, ByVal idtipopag As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Integers are boxed into the array with their values at this moment. Changing the
            ' caller's variables afterwards does not change what is sent.
            Return Me.BeginInvoke("AttivaCodice", New Object() {cl, idcliente, idpartner, emailrif, idtipopag}, callback, asyncState)
        End Function
        
        Public Function EndAttivaCodice(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' CType from Object to Integer goes through the VB runtime conversion, so a Nothing
            ' element would come back as 0 instead of throwing.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub AttivaCodiceAsync(ByVal cl As String, ByVal idcliente As Integer, ByVal idpartner As Integer, ByVal emailrif As String, ByVal idtipopag As Integer)
            Me.AttivaCodiceAsync(cl, idcliente, idpartner, emailrif, idtipopag, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument array is built anew on each call, so overlapping AttivaCodiceAsync calls
        ''' never share argument values.
        ''' </summary>
        Public Overloads Sub AttivaCodiceAsync(ByVal cl As String, ByVal idcliente As Integer, ByVal idpartner As Integer, ByVal emailrif As String, ByVal idtipopag As Integer, ByVal userState As Object)
            If (Me.AttivaCodiceOperationCompleted Is Nothing) Then
                Me.AttivaCodiceOperationCompleted = AddressOf Me.OnAttivaCodiceOperationCompleted
            End If
            Me.InvokeAsync("AttivaCodice", New Object() {cl, idcliente, idpartner, emailrif, idtipopag}, Me.AttivaCodiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnAttivaCodiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.AttivaCodiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttivaCodiceCompleted(Me, New AttivaCodiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends one Integer under the element name len and gets a String back. The client places
        ''' no range on len, so zero or negative values go to the service as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/GeneraProductActivationKey", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeneraProductActivationKey(ByVal len As Integer) As String
            Dim results() As Object = Me.Invoke("GeneraProductActivationKey", New Object() {len})
            ' A String result goes through the VB runtime conversion, so a Nothing element comes
            ' back as Nothing. Test for Nothing before using the returned text.
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGeneraProductActivationKey(ByVal len As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Uses the same name string and one-element array as the blocking call. Only the
            ' attributed method's metadata decides how len is serialised.
            Return Me.BeginInvoke("GeneraProductActivationKey", New Object() {len}, callback, asyncState)
        End Function
        
        Public Function EndGeneraProductActivationKey(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GeneraProductActivationKeyAsync(ByVal len As Integer)
            Me.GeneraProductActivationKeyAsync(len, Nothing)
        End Sub
        
        ''' <summary>
        ''' Because Option Strict is Off, a Long or Double argument is narrowed to Integer at the
        ''' call. A value above Integer.MaxValue, such as 3000000000, throws OverflowException
        ''' before InvokeAsync runs.
        ''' </summary>
        Public Overloads Sub GeneraProductActivationKeyAsync(ByVal len As Integer, ByVal userState As Object)
            If (Me.GeneraProductActivationKeyOperationCompleted Is Nothing) Then
                Me.GeneraProductActivationKeyOperationCompleted = AddressOf Me.OnGeneraProductActivationKeyOperationCompleted
            End If
            Me.InvokeAsync("GeneraProductActivationKey", New Object() {len}, Me.GeneraProductActivationKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGeneraProductActivationKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GeneraProductActivationKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GeneraProductActivationKeyCompleted(Me, New GeneraProductActivationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Seven values in order: codLic, email, PAK, Nome, cognome, oldIDcli, cambioCL. oldIDcli
        ''' is the only Integer. The element names follow the parameter names exactly, including the
        ''' capital N of Nome and the lower-case c of cognome.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/SaveChache", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveChache(ByVal codLic As String, ByVal email As String, ByVal PAK As String, ByVal Nome As String, ByVal cognome As String, ByVal oldIDcli As Integer, ByVal cambioCL As String) As Boolean
            Dim results() As Object = Me.Invoke("SaveChache", New Object() {codLic, email, PAK, Nome, cognome, oldIDcli, cambioCL})
            ' A Boolean result of False is a reply from the service. A failed call throws instead
            ' of returning False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginSaveChache(ByVal codLic As String, ByVal email As String, ByVal PAK As String, ByVal Nome As String, ByVal cognome As String, ByVal oldIDcli As Integer, ByVal cambioCL As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' A parameter added to SaveChache must also be added to this array, to the blocking
            ' call's array and to SaveChacheAsync's array, in the same position in each.
            Return Me.BeginInvoke("SaveChache", New Object() {codLic, email, PAK, Nome, cognome, oldIDcli, cambioCL}, callback, asyncState)
        End Function
        
        Public Function EndSaveChache(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' CType from Object to Boolean goes through the VB runtime conversion, so a Nothing
            ' element would come back as False rather than throw.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SaveChacheAsync(ByVal codLic As String, ByVal email As String, ByVal PAK As String, ByVal Nome As String, ByVal cognome As String, ByVal oldIDcli As Integer, ByVal cambioCL As String)
            Me.SaveChacheAsync(codLic, email, PAK, Nome, cognome, oldIDcli, cambioCL, Nothing)
        End Sub
        
        Public Overloads Sub SaveChacheAsync(ByVal codLic As String, ByVal email As String, ByVal PAK As String, ByVal Nome As String, ByVal cognome As String, ByVal oldIDcli As Integer, ByVal cambioCL As String, ByVal userState As Object)
            If (Me.SaveChacheOperationCompleted Is Nothing) Then
                Me.SaveChacheOperationCompleted = AddressOf Me.OnSaveChacheOperationCompleted
            End If
            ' cambioCL goes out as a String even though oldIDcli next to it is an Integer. With
            ' Option Strict Off, passing a number for cambioCL turns it into text at the call, so
            ' 5 is sent as "5".
            Me.InvokeAsync("SaveChache", New Object() {codLic, email, PAK, Nome, cognome, oldIDcli, cambioCL}, Me.SaveChacheOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveChacheOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveChacheCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveChacheCompleted(Me, New SaveChacheCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes codLic and PAK and returns a ChacheAttivazione, the same type LoadChacheCLEmail
        ''' returns. The two requests differ only in the name string and in their second element,
        ''' PAK here and EmailRif there.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/LoadChacheCLPAK", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadChacheCLPAK(ByVal codLic As String, ByVal PAK As String) As ChacheAttivazione
            ' Both arguments are Strings, so swapping them compiles and sends each value under the
            ' other's element name.
            Dim results() As Object = Me.Invoke("LoadChacheCLPAK", New Object() {codLic, PAK})
            Return CType(results(0),ChacheAttivazione)
        End Function
        
        Public Function BeginLoadChacheCLPAK(ByVal codLic As String, ByVal PAK As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LoadChacheCLPAK", New Object() {codLic, PAK}, callback, asyncState)
        End Function
        
        Public Function EndLoadChacheCLPAK(ByVal asyncResult As System.IAsyncResult) As ChacheAttivazione
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' EndLoadChacheCLEmail has the same result type, so this cast would not reject an
            ' IAsyncResult that came from BeginLoadChacheCLEmail.
            Return CType(results(0),ChacheAttivazione)
        End Function
        
        Public Overloads Sub LoadChacheCLPAKAsync(ByVal codLic As String, ByVal PAK As String)
            Me.LoadChacheCLPAKAsync(codLic, PAK, Nothing)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync returns no IAsyncResult, so EndLoadChacheCLPAK cannot collect the result of
        ''' this call. It arrives only through LoadChacheCLPAKCompleted.
        ''' </summary>
        Public Overloads Sub LoadChacheCLPAKAsync(ByVal codLic As String, ByVal PAK As String, ByVal userState As Object)
            If (Me.LoadChacheCLPAKOperationCompleted Is Nothing) Then
                Me.LoadChacheCLPAKOperationCompleted = AddressOf Me.OnLoadChacheCLPAKOperationCompleted
            End If
            Me.InvokeAsync("LoadChacheCLPAK", New Object() {codLic, PAK}, Me.LoadChacheCLPAKOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadChacheCLPAKOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadChacheCLPAKCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadChacheCLPAKCompleted(Me, New LoadChacheCLPAKCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' One String in, one Integer out. The client gives the Integer no meaning and returns it
        ''' exactly as the service sent it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/DELChacheEmail", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DELChacheEmail(ByVal email As String) As Integer
            Dim results() As Object = Me.Invoke("DELChacheEmail", New Object() {email})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginDELChacheEmail(ByVal email As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The element name email is also used by VerificaEmailRif, RegistraAnagrafica and
            ' SaveChache. Each request is wrapped in its own operation element, so the names do
            ' not clash.
            Return Me.BeginInvoke("DELChacheEmail", New Object() {email}, callback, asyncState)
        End Function
        
        Public Function EndDELChacheEmail(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub DELChacheEmailAsync(ByVal email As String)
            Me.DELChacheEmailAsync(email, Nothing)
        End Sub
        
        Public Overloads Sub DELChacheEmailAsync(ByVal email As String, ByVal userState As Object)
            If (Me.DELChacheEmailOperationCompleted Is Nothing) Then
                Me.DELChacheEmailOperationCompleted = AddressOf Me.OnDELChacheEmailOperationCompleted
            End If
            ' The table of pending calls keyed by userState covers every operation on this
            ' instance. Reusing a userState that a still-pending call of any other operation holds
            ' is therefore rejected as well.
            Me.InvokeAsync("DELChacheEmail", New Object() {email}, Me.DELChacheEmailOperationCompleted, userState)
        End Sub
        
        Private Sub OnDELChacheEmailOperationCompleted(ByVal arg As Object)
            If (Not (Me.DELChacheEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DELChacheEmailCompleted(Me, New DELChacheEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The second element is EmailRif, with capital E and R, while RecuperaAnagrafica and
        ''' InviaCredenziali send emailrif in lower case. XML names are case-sensitive, so this
        ''' parameter name must keep exactly this spelling.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/LoadChacheCLEmail", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadChacheCLEmail(ByVal codLic As String, ByVal EmailRif As String) As ChacheAttivazione
            Dim results() As Object = Me.Invoke("LoadChacheCLEmail", New Object() {codLic, EmailRif})
            Return CType(results(0),ChacheAttivazione)
        End Function
        
        Public Function BeginLoadChacheCLEmail(ByVal codLic As String, ByVal EmailRif As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same order as the blocking call: codLic first, then EmailRif.
            Return Me.BeginInvoke("LoadChacheCLEmail", New Object() {codLic, EmailRif}, callback, asyncState)
        End Function
        
        Public Function EndLoadChacheCLEmail(ByVal asyncResult As System.IAsyncResult) As ChacheAttivazione
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ChacheAttivazione)
        End Function
        
        Public Overloads Sub LoadChacheCLEmailAsync(ByVal codLic As String, ByVal EmailRif As String)
            Me.LoadChacheCLEmailAsync(codLic, EmailRif, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState can be any object, such as a per-request holder, so the completion handler can
        ''' match each reply to the request that produced it.
        ''' </summary>
        Public Overloads Sub LoadChacheCLEmailAsync(ByVal codLic As String, ByVal EmailRif As String, ByVal userState As Object)
            If (Me.LoadChacheCLEmailOperationCompleted Is Nothing) Then
                Me.LoadChacheCLEmailOperationCompleted = AddressOf Me.OnLoadChacheCLEmailOperationCompleted
            End If
            Me.InvokeAsync("LoadChacheCLEmail", New Object() {codLic, EmailRif}, Me.LoadChacheCLEmailOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadChacheCLEmailOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadChacheCLEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised whether or not the call succeeded. The ChacheAttivazione should be read
                ' only after Error and Cancelled have been checked.
                RaiseEvent LoadChacheCLEmailCompleted(Me, New LoadChacheCLEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Eight values in order: destinatario, pak, Cl, nome, cognome, idpartner, lingua,
        ''' personalizzazione. Here idpartner is an Integer, and pak is in lower case, unlike the
        ''' PAK element of SaveChache and LoadChacheCLPAK.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/SendEmailPAK", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendEmailPAK(ByVal destinatario As String, ByVal pak As String, ByVal Cl As String, ByVal nome As String, ByVal cognome As String, ByVal idpartner As Integer, ByVal lingua As String, ByVal personalizzazione As String) As Boolean
            Dim results() As Object = Me.Invoke("SendEmailPAK", New Object() {destinatario, pak, Cl, nome, cognome, idpartner, lingua, personalizzazione})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginSendEmailPAK(ByVal destinatario As String, ByVal pak As String, ByVal Cl As String, ByVal nome As String, ByVal cognome As String, ByVal idpartner As Integer, ByVal lingua As String, ByVal personalizzazione As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The first five entries are all Strings, so an ordering slip among them compiles and
            ' shows up only in the message the service receives.
            Return Me.BeginInvoke("SendEmailPAK", New Object() {destinatario, pak, Cl, nome, cognome, idpartner, lingua, personalizzazione}, callback, asyncState)
        End Function
        
        Public Function EndSendEmailPAK(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SendEmailPAKAsync(ByVal destinatario As String, ByVal pak As String, ByVal Cl As String, ByVal nome As String, ByVal cognome As String, ByVal idpartner As Integer, ByVal lingua As String, ByVal personalizzazione As String)
            Me.SendEmailPAKAsync(destinatario, pak, Cl, nome, cognome, idpartner, lingua, personalizzazione, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate must exist before InvokeAsync runs, because InvokeAsync receives it as an
        ''' argument. Without the Nothing test a new delegate would be built on every call; calls
        ''' would still work, but each one would allocate.
        ''' </summary>
        Public Overloads Sub SendEmailPAKAsync(ByVal destinatario As String, ByVal pak As String, ByVal Cl As String, ByVal nome As String, ByVal cognome As String, ByVal idpartner As Integer, ByVal lingua As String, ByVal personalizzazione As String, ByVal userState As Object)
            If (Me.SendEmailPAKOperationCompleted Is Nothing) Then
                Me.SendEmailPAKOperationCompleted = AddressOf Me.OnSendEmailPAKOperationCompleted
            End If
            Me.InvokeAsync("SendEmailPAK", New Object() {destinatario, pak, Cl, nome, cognome, idpartner, lingua, personalizzazione}, Me.SendEmailPAKOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendEmailPAKOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendEmailPAKCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendEmailPAKCompleted(Me, New SendEmailPAKCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' idpartner is a String in this operation, not an Integer as in RegistraAnagrafica,
        ''' AttivaCodice and SendEmailPAK. With Option Strict Off, a caller's Integer 7 becomes "7"
        ''' at the call site, so one caller variable can feed both kinds.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/InviaCredenziali", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InviaCredenziali(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String) As Integer
            Dim results() As Object = Me.Invoke("InviaCredenziali", New Object() {emailrif, lingua, idpartner, personalizzazione})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginInviaCredenziali(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' All four values are Strings, in order emailrif, lingua, idpartner,
            ' personalizzazione. Only the order of this array keeps each value under its own
            ' element name.
            Return Me.BeginInvoke("InviaCredenziali", New Object() {emailrif, lingua, idpartner, personalizzazione}, callback, asyncState)
        End Function
        
        Public Function EndInviaCredenziali(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub InviaCredenzialiAsync(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String)
            Me.InviaCredenzialiAsync(emailrif, lingua, idpartner, personalizzazione, Nothing)
        End Sub
        
        Public Overloads Sub InviaCredenzialiAsync(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String, ByVal userState As Object)
            If (Me.InviaCredenzialiOperationCompleted Is Nothing) Then
                Me.InviaCredenzialiOperationCompleted = AddressOf Me.OnInviaCredenzialiOperationCompleted
            End If
            ' Sent under the name InviaCredenziali. InviaCLfromChacheAsync builds an identical
            ' array, so the name string is the only thing that separates the two requests.
            Me.InvokeAsync("InviaCredenziali", New Object() {emailrif, lingua, idpartner, personalizzazione}, Me.InviaCredenzialiOperationCompleted, userState)
        End Sub
        
        Private Sub OnInviaCredenzialiOperationCompleted(ByVal arg As Object)
            If (Not (Me.InviaCredenzialiCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InviaCredenzialiCompleted(Me, New InviaCredenzialiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same four String parameters as InviaCredenziali, in the same order and with
        ''' the same element names. Only the operation name and SOAP action differ, so a wrong name
        ''' string would reach the other operation without any type error.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/InviaCLfromChache", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InviaCLfromChache(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String) As Integer
            Dim results() As Object = Me.Invoke("InviaCLfromChache", New Object() {emailrif, lingua, idpartner, personalizzazione})
            ' The Integer reply is returned as the service sent it, with no interpretation here.
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginInviaCLfromChache(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("InviaCLfromChache", New Object() {emailrif, lingua, idpartner, personalizzazione}, callback, asyncState)
        End Function
        
        Public Function EndInviaCLfromChache(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub InviaCLfromChacheAsync(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String)
            Me.InviaCLfromChacheAsync(emailrif, lingua, idpartner, personalizzazione, Nothing)
        End Sub
        
        Public Overloads Sub InviaCLfromChacheAsync(ByVal emailrif As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String, ByVal userState As Object)
            If (Me.InviaCLfromChacheOperationCompleted Is Nothing) Then
                Me.InviaCLfromChacheOperationCompleted = AddressOf Me.OnInviaCLfromChacheOperationCompleted
            End If
            ' The name string selects both the SOAP action and the attributed method that
            ' describes the message. Copying the InviaCredenziali body here without changing the
            ' string would send that other operation.
            Me.InvokeAsync("InviaCLfromChache", New Object() {emailrif, lingua, idpartner, personalizzazione}, Me.InviaCLfromChacheOperationCompleted, userState)
        End Sub
        
        Private Sub OnInviaCLfromChacheOperationCompleted(ByVal arg As Object)
            If (Not (Me.InviaCLfromChacheCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InviaCLfromChacheCompleted(Me, New InviaCLfromChacheCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two Strings, cl and then pak, both in lower case, and a Boolean reply. The element names
        ''' differ in case from the PAK of LoadChacheCLPAK.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/CompletAttivazione", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CompletAttivazione(ByVal cl As String, ByVal pak As String) As Boolean
            Dim results() As Object = Me.Invoke("CompletAttivazione", New Object() {cl, pak})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginCompletAttivazione(ByVal cl As String, ByVal pak As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both arguments are Strings, so only the order of this array keeps cl and pak under
            ' their own elements.
            Return Me.BeginInvoke("CompletAttivazione", New Object() {cl, pak}, callback, asyncState)
        End Function
        
        Public Function EndCompletAttivazione(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CompletAttivazioneAsync(ByVal cl As String, ByVal pak As String)
            Me.CompletAttivazioneAsync(cl, pak, Nothing)
        End Sub
        
        Public Overloads Sub CompletAttivazioneAsync(ByVal cl As String, ByVal pak As String, ByVal userState As Object)
            If (Me.CompletAttivazioneOperationCompleted Is Nothing) Then
                Me.CompletAttivazioneOperationCompleted = AddressOf Me.OnCompletAttivazioneOperationCompleted
            End If
            ' Like the other Async methods, this returns at once, and the Boolean reply arrives
            ' only through CompletAttivazioneCompleted.
            Me.InvokeAsync("CompletAttivazione", New Object() {cl, pak}, Me.CompletAttivazioneOperationCompleted, userState)
        End Sub
        
        Private Sub OnCompletAttivazioneOperationCompleted(ByVal arg As Object)
            If (Not (Me.CompletAttivazioneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CompletAttivazioneCompleted(Me, New CompletAttivazioneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Five Strings: emailrif, Cl, lingua, idpartner, personalizzazione. Cl has a capital C
        ''' here, while AttivaCodice and CompletAttivazione send cl, so the element names differ by
        ''' case.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/InviaAttivazioneCompleta", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InviaAttivazioneCompleta(ByVal emailrif As String, ByVal Cl As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String) As Integer
            Dim results() As Object = Me.Invoke("InviaAttivazioneCompleta", New Object() {emailrif, Cl, lingua, idpartner, personalizzazione})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginInviaAttivazioneCompleta(ByVal emailrif As String, ByVal Cl As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The position of Cl, second after emailrif, must match the attributed method. Moving
            ' it compiles, because every entry is a String.
            Return Me.BeginInvoke("InviaAttivazioneCompleta", New Object() {emailrif, Cl, lingua, idpartner, personalizzazione}, callback, asyncState)
        End Function
        
        Public Function EndInviaAttivazioneCompleta(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub InviaAttivazioneCompletaAsync(ByVal emailrif As String, ByVal Cl As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String)
            Me.InviaAttivazioneCompletaAsync(emailrif, Cl, lingua, idpartner, personalizzazione, Nothing)
        End Sub
        
        Public Overloads Sub InviaAttivazioneCompletaAsync(ByVal emailrif As String, ByVal Cl As String, ByVal lingua As String, ByVal idpartner As String, ByVal personalizzazione As String, ByVal userState As Object)
            If (Me.InviaAttivazioneCompletaOperationCompleted Is Nothing) Then
                Me.InviaAttivazioneCompletaOperationCompleted = AddressOf Me.OnInviaAttivazioneCompletaOperationCompleted
            End If
            ' Builds the same five-element array as the blocking call and uses the cached
            ' delegate.
            Me.InvokeAsync("InviaAttivazioneCompleta", New Object() {emailrif, Cl, lingua, idpartner, personalizzazione}, Me.InviaAttivazioneCompletaOperationCompleted, userState)
        End Sub
        
        Private Sub OnInviaAttivazioneCompletaOperationCompleted(ByVal arg As Object)
            If (Not (Me.InviaAttivazioneCompletaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InviaAttivazioneCompletaCompleted(Me, New InviaAttivazioneCompletaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' One String in, one Integer out. The method name starts with a lower-case letter, and
        ''' that exact spelling appears in both the SOAP action and the name string passed to
        ''' Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/findIDCLIbyCL", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function findIDCLIbyCL(ByVal cl As String) As Integer
            Dim results() As Object = Me.Invoke("findIDCLIbyCL", New Object() {cl})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginfindIDCLIbyCL(ByVal cl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("findIDCLIbyCL", New Object() {cl}, callback, asyncState)
        End Function
        
        Public Function EndfindIDCLIbyCL(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The reply is converted to Integer through the VB runtime, as in the blocking form.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub findIDCLIbyCLAsync(ByVal cl As String)
            Me.findIDCLIbyCLAsync(cl, Nothing)
        End Sub
        
        Public Overloads Sub findIDCLIbyCLAsync(ByVal cl As String, ByVal userState As Object)
            If (Me.findIDCLIbyCLOperationCompleted Is Nothing) Then
                Me.findIDCLIbyCLOperationCompleted = AddressOf Me.OnfindIDCLIbyCLOperationCompleted
            End If
            ' The name string keeps the lower-case f. The base class looks the method up by this
            ' string, so its spelling has to match the attributed method.
            Me.InvokeAsync("findIDCLIbyCL", New Object() {cl}, Me.findIDCLIbyCLOperationCompleted, userState)
        End Sub
        
        Private Sub OnfindIDCLIbyCLOperationCompleted(ByVal arg As Object)
            If (Not (Me.findIDCLIbyCLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent findIDCLIbyCLCompleted(Me, New findIDCLIbyCLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes an Integer IDcliente and returns a String, the opposite of findIDCLIbyCL, which
        ''' takes a String and returns an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/getEmailRIF", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getEmailRIF(ByVal IDcliente As Integer) As String
            Dim results() As Object = Me.Invoke("getEmailRIF", New Object() {IDcliente})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetEmailRIF(ByVal IDcliente As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getEmailRIF", New Object() {IDcliente}, callback, asyncState)
        End Function
        
        Public Function EndgetEmailRIF(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' A Nothing element converts to Nothing here, not to an empty string.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub getEmailRIFAsync(ByVal IDcliente As Integer)
            Me.getEmailRIFAsync(IDcliente, Nothing)
        End Sub
        
        Public Overloads Sub getEmailRIFAsync(ByVal IDcliente As Integer, ByVal userState As Object)
            If (Me.getEmailRIFOperationCompleted Is Nothing) Then
                Me.getEmailRIFOperationCompleted = AddressOf Me.OngetEmailRIFOperationCompleted
            End If
            ' IDcliente is boxed into the array with its value at this moment.
            Me.InvokeAsync("getEmailRIF", New Object() {IDcliente}, Me.getEmailRIFOperationCompleted, userState)
        End Sub
        
        Private Sub OngetEmailRIFOperationCompleted(ByVal arg As Object)
            If (Not (Me.getEmailRIFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getEmailRIFCompleted(Me, New getEmailRIFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends IDcliente first, then nome, cognome and email, and returns a String rather than a
        ''' Boolean or Integer. The three Strings can be swapped without a compile error.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/AggiornaUtenza", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AggiornaUtenza(ByVal IDcliente As Integer, ByVal nome As String, ByVal cognome As String, ByVal email As String) As String
            Dim results() As Object = Me.Invoke("AggiornaUtenza", New Object() {IDcliente, nome, cognome, email})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginAggiornaUtenza(ByVal IDcliente As Integer, ByVal nome As String, ByVal cognome As String, ByVal email As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The order IDcliente, nome, cognome, email must stay as in the attributed method.
            ' Only IDcliente's position is protected by its type.
            Return Me.BeginInvoke("AggiornaUtenza", New Object() {IDcliente, nome, cognome, email}, callback, asyncState)
        End Function
        
        Public Function EndAggiornaUtenza(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AggiornaUtenzaAsync(ByVal IDcliente As Integer, ByVal nome As String, ByVal cognome As String, ByVal email As String)
            Me.AggiornaUtenzaAsync(IDcliente, nome, cognome, email, Nothing)
        End Sub
        
        Public Overloads Sub AggiornaUtenzaAsync(ByVal IDcliente As Integer, ByVal nome As String, ByVal cognome As String, ByVal email As String, ByVal userState As Object)
            If (Me.AggiornaUtenzaOperationCompleted Is Nothing) Then
                Me.AggiornaUtenzaOperationCompleted = AddressOf Me.OnAggiornaUtenzaOperationCompleted
            End If
            ' Builds the same four-element array as the blocking call and passes the caller's
            ' userState through unchanged.
            Me.InvokeAsync("AggiornaUtenza", New Object() {IDcliente, nome, cognome, email}, Me.AggiornaUtenzaOperationCompleted, userState)
        End Sub
        
        Private Sub OnAggiornaUtenzaOperationCompleted(ByVal arg As Object)
            If (Not (Me.AggiornaUtenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AggiornaUtenzaCompleted(Me, New AggiornaUtenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two Strings, CL and then emailRif with a capital R. That makes a third spelling of this
        ''' element in the class, beside emailrif and EmailRif, and XML treats each spelling as a
        ''' different name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ws_ProvisioningBelleno/Attivazione/ResetOrdine", RequestNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", ResponseNamespace:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ResetOrdine(ByVal CL As String, ByVal emailRif As String) As Boolean
            Dim results() As Object = Me.Invoke("ResetOrdine", New Object() {CL, emailRif})
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginResetOrdine(ByVal CL As String, ByVal emailRif As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both entries are Strings, so their order in this array is the only thing that places
            ' them under the right elements.
            Return Me.BeginInvoke("ResetOrdine", New Object() {CL, emailRif}, callback, asyncState)
        End Function
        
        Public Function EndResetOrdine(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ResetOrdineAsync(ByVal CL As String, ByVal emailRif As String)
            Me.ResetOrdineAsync(CL, emailRif, Nothing)
        End Sub
        
        Public Overloads Sub ResetOrdineAsync(ByVal CL As String, ByVal emailRif As String, ByVal userState As Object)
            If (Me.ResetOrdineOperationCompleted Is Nothing) Then
                Me.ResetOrdineOperationCompleted = AddressOf Me.OnResetOrdineOperationCompleted
            End If
            ' The last Async method here. It follows the same pattern: it creates the delegate on
            ' first use, then calls InvokeAsync with the caller's userState.
            Me.InvokeAsync("ResetOrdine", New Object() {CL, emailRif}, Me.ResetOrdineOperationCompleted, userState)
        End Sub
        
        Private Sub OnResetOrdineOperationCompleted(ByVal arg As Object)
            If (Not (Me.ResetOrdineCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ResetOrdineCompleted(Me, New ResetOrdineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class. It cancels the pending event-based call that was started
        ''' with this same userState object. Blocking calls and Begin/End calls are never registered
        ''' under a userState, so they are not reached by this.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This only forwards, so calling CancelAsync through a base-typed reference, which
            ' reaches the base method directly, has the same effect.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty instance itself, returns False before any parsing, so
            ' clearing Url that way never triggers the credential switch.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed address. This method,
            ' and any Url set that reaches it, then throws instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is the effective port. When the address names no port, the scheme's default is
            ' used, so plain http counts as 80 and https as 443.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Reached only for localhost on port 1024 or above. LOCALHOST and localhost match
                ' alike, because the comparison is ordinal and ignores case.
                Return true
            End If
            ' Any other host, or localhost on a port below 1024, ends here.
            Return false
        End Function
    End Class
    
End Namespace
