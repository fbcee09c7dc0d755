' Wraps a remote SOAP logging service as a client proxy. Each public call packs its arguments into
' an object array, hands it to the SoapHttpClientProtocol base, and unboxes the single integer the
' service returns. Every operation has a blocking call and a Begin/End pair, and the IAsyncResult
' from a Begin call must be passed to the matching End call. The four Log overloads share one .NET
' name, so each extra overload carries its own message name, and the string given to Invoke or
' BeginInvoke must match it. The endpoint address comes from application settings and is set in
' the constructor.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsLogEsecuzione
    
    ''' <summary>
    ''' The binding name and namespace here must agree with the service description, and each method
    ''' repeats the namespace so the server can match the wrapped request elements.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LogEsecuzioneSoap", [Namespace]:="http://tempuri.org/belleno/LogEsecuzione")>  _
    Public Class LogEsecuzione
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' The setting is read each time a proxy is constructed, so changing Url on one
            ' instance afterwards redirects only that instance.
            Me.Url = Global.Belleno.My.MySettings.Default.Belleno_wsLogEsecuzione_LogEsecuzione
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/LogEsecuzione/Log", RequestNamespace:="http://tempuri.org/belleno/LogEsecuzione", ResponseNamespace:="http://tempuri.org/belleno/LogEsecuzione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Log(ByVal sn As String) As Integer
            ' Invoke looks up this method's SOAP metadata by the name given, serializes the array
            ' against its parameters in order, and blocks until the reply arrives. A SOAP fault
            ' surfaces as a SoapException and a transport failure as a WebException.
            Dim results() As Object = Me.Invoke("Log", New Object() {sn})
            ' The wrapped response holds one result element, so the array has one value, which
            ' CType unboxes to Integer.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Sends the same request without blocking; callback runs when the reply arrives, and
        ''' asyncState comes back through the IAsyncResult.
        ''' </summary>
        Public Function BeginLog(ByVal sn As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Log", New Object() {sn}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits if the call started by BeginLog is still running, and rethrows any fault raised
        ''' while it ran.
        ''' </summary>
        Public Function EndLog(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Has the same shape as the two-argument Log overload below, but uses its own SOAP action,
        ''' so the service sees them as separate operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/LogEsecuzione/LogSNandVersion", RequestNamespace:="http://tempuri.org/belleno/LogEsecuzione", ResponseNamespace:="http://tempuri.org/belleno/LogEsecuzione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogSNandVersion(ByVal sn As String, ByVal version As String) As Integer
            Dim results() As Object = Me.Invoke("LogSNandVersion", New Object() {sn, version})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginLogSNandVersion(ByVal sn As String, ByVal version As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LogSNandVersion", New Object() {sn, version}, callback, asyncState)
        End Function
        
        Public Function EndLogSNandVersion(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' MessageName Log1 lets this overload coexist with the other Log methods. On the wire it
        ''' travels under the action and element names given here, and the attribute on the return
        ''' type renames its result element.
        ''' </summary>
        <System.Web.Services.WebMethodAttribute(MessageName:="Log1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/LogEsecuzione/Invio SN e Versione", RequestElementName:="Invio SN e Versione", RequestNamespace:="http://tempuri.org/belleno/LogEsecuzione", ResponseElementName:="Invio SN e VersioneResponse", ResponseNamespace:="http://tempuri.org/belleno/LogEsecuzione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Log(ByVal sn As String, ByVal version As String) As <System.Xml.Serialization.XmlElementAttribute("Invio SN e VersioneResult")> Integer
            ' "Log1", not "Log", selects this overload's metadata; passing "Log" would serialize
            ' against the single-argument Log instead.
            Dim results() As Object = Me.Invoke("Log1", New Object() {sn, version})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' The Begin and End names follow the message name rather than the method name.
        ''' </summary>
        Public Function BeginLog1(ByVal sn As String, ByVal version As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Log1", New Object() {sn, version}, callback, asyncState)
        End Function
        
        Public Function EndLog1(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        <System.Web.Services.WebMethodAttribute(MessageName:="Log2"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/LogEsecuzione/Invio SN, Versione, NumeroMacro e UsoWindo"& _ 
            "wsLogin", RequestElementName:="Invio SN, Versione, NumeroMacro e UsoWindowsLogin", RequestNamespace:="http://tempuri.org/belleno/LogEsecuzione", ResponseElementName:="Invio SN, Versione, NumeroMacro e UsoWindowsLoginResponse", ResponseNamespace:="http://tempuri.org/belleno/LogEsecuzione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Log(ByVal sn As String, ByVal version As String, ByVal numeroMacro As Integer, ByVal usoWindowsLogin As Boolean) As <System.Xml.Serialization.XmlElementAttribute("Invio SN, Versione, NumeroMacro e UsoWindowsLoginResult")> Integer
            ' Array order must follow the declaration: numeroMacro 3 and usoWindowsLogin True are
            ' sent as the third and fourth elements, after sn and version.
            Dim results() As Object = Me.Invoke("Log2", New Object() {sn, version, numeroMacro, usoWindowsLogin})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginLog2(ByVal sn As String, ByVal version As String, ByVal numeroMacro As Integer, ByVal usoWindowsLogin As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Log2", New Object() {sn, version, numeroMacro, usoWindowsLogin}, callback, asyncState)
        End Function
        
        Public Function EndLog2(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' This largest overload sends nine values. The long action and element names are split
        ''' across lines only by string concatenation.
        ''' </summary>
        <System.Web.Services.WebMethodAttribute(MessageName:="Log3"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/LogEsecuzione/Invio SN, Versione, NumeroMacro e UsoWindo"& _ 
            "wsLogin e info configurazione", RequestElementName:="Invio SN, Versione, NumeroMacro e UsoWindowsLogin e info configurazione", RequestNamespace:="http://tempuri.org/belleno/LogEsecuzione", ResponseElementName:="Invio SN, Versione, NumeroMacro e UsoWindowsLogin e info configurazioneRes"& _ 
            "ponse", ResponseNamespace:="http://tempuri.org/belleno/LogEsecuzione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Log(ByVal sn As String, ByVal version As String, ByVal numeroMacro As Integer, ByVal NumeroForm As Integer, ByVal usoWindowsLogin As Boolean, ByVal toolbarinstallata As Boolean, ByVal intPinTimeout As Integer, ByVal avvioBelleno As Boolean, ByVal saveForm As Boolean) As <System.Xml.Serialization.XmlElementAttribute("Invio SN, Versione, NumeroMacro e UsoWindowsLogin e info configurazioneR"& _ 
            "esult")> Integer
            ' Swapping two Integers such as numeroMacro and NumeroForm would still serialize
            ' without error but would put each value under the other's element.
            Dim results() As Object = Me.Invoke("Log3", New Object() {sn, version, numeroMacro, NumeroForm, usoWindowsLogin, toolbarinstallata, intPinTimeout, avvioBelleno, saveForm})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginLog3(ByVal sn As String, ByVal version As String, ByVal numeroMacro As Integer, ByVal NumeroForm As Integer, ByVal usoWindowsLogin As Boolean, ByVal toolbarinstallata As Boolean, ByVal intPinTimeout As Integer, ByVal avvioBelleno As Boolean, ByVal saveForm As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The nine values come before callback and asyncState, which BeginInvoke keeps apart
            ' from the payload.
            Return Me.BeginInvoke("Log3", New Object() {sn, version, numeroMacro, NumeroForm, usoWindowsLogin, toolbarinstallata, intPinTimeout, avvioBelleno, saveForm}, callback, asyncState)
        End Function
        
        Public Function EndLog3(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result is unboxed the same way as in the blocking Log3 call.
            Return CType(results(0),Integer)
        End Function
    End Class
End Namespace
