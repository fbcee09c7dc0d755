' Calls a SOAP web service over HTTP that sends credentials for an email address, a language code
' and a support value, and returns an integer result. The constructor takes the endpoint URL from
' application settings. InviaCredenziali blocks until the reply arrives. BeginInviaCredenziali and
' EndInviaCredenziali split that same call in two, and End must receive the IAsyncResult that
' Begin returned.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

Namespace wsAttivazione
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AttivazioneSoap", [Namespace]:="http://tempuri.org/belleno/Attivazione")>  _
    Public Class Attivazione
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Reads the endpoint from application settings, so pointing the client at another
            ' server means changing that setting, not this class.
            Me.Url = Global.Belleno.My.MySettings.Default.Belleno_wsAttivazione_Attivazione
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/Attivazione/InviaCredenziali", RequestNamespace:="http://tempuri.org/belleno/Attivazione", ResponseNamespace:="http://tempuri.org/belleno/Attivazione", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InviaCredenziali(ByVal strEmail As String, ByVal strCodLingua As String, ByVal strSupport As String) As Integer
            ' Invoke serializes the three arguments in this order as the wrapped request elements
            ' and blocks until the response arrives; a SOAP fault surfaces as an exception rather
            ' than a return value.
            Dim results() As Object = Me.Invoke("InviaCredenziali", New Object() {strEmail, strCodLingua, strSupport})
            ' Index 0 of the result array holds the service's return value.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginInviaCredenziali(ByVal strEmail As String, ByVal strCodLingua As String, ByVal strSupport As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same request without blocking; callback runs on completion and asyncState
            ' comes back through the returned IAsyncResult.
            Return Me.BeginInvoke("InviaCredenziali", New Object() {strEmail, strCodLingua, strSupport}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndInviaCredenziali(ByVal asyncResult As System.IAsyncResult) As Integer
            ' Waits for completion if needed and rethrows any error raised during the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
    End Class
    
End Namespace
