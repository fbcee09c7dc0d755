' Calls a SOAP service with three operations. Enroll sends a user record, a version choice, a
' certificate holder and a string list, and gets all four back along with an integer code.
' CompletaAttivazione takes an order detail id and a serial number and returns an integer. Check
' takes no input and returns a string. Each operation has a blocking form and a Begin/End pair,
' where End needs the IAsyncResult from the matching Begin. Utente, Certificato and VERSIONE are
' the XML-serialized types that Enroll exchanges.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

Namespace wsEnroll
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AutoEnrollSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class AutoEnroll
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings, so it can be changed without touching
            ' this class.
            Me.Url = Global.Belleno.My.MySettings.Default.Belleno_wsEnroll_AutoEnroll
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Rilascia un CER o un PFX secondo la versione", RequestElementName:="Rilascia un CER o un PFX secondo la versione", RequestNamespace:="http://tempuri.org/", ResponseElementName:="Rilascia un CER o un PFX secondo la versioneResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Enroll(ByRef myUtente As Utente, ByRef version As VERSIONE, ByRef certificate As Certificato, ByRef Lista() As String) As <System.Xml.Serialization.XmlElementAttribute("Rilascia un CER o un PFX secondo la versioneResult")> Integer
            ' "Enroll" is the name of this method and is used to look up its attribute, so the
            ' request goes out under the element and action named there, not under "Enroll". All
            ' four arguments travel both ways, and the lines below overwrite the caller's
            ' variables with whatever the service sends back.
            Dim results() As Object = Me.Invoke("Enroll", New Object() {myUtente, version, certificate, Lista})
            ' Results are positional: index 0 is the return code and indexes 1 to 4 follow the
            ' parameter order, so reordering the parameters means reordering these casts too.
            myUtente = CType(results(1),Utente)
            version = CType(results(2),VERSIONE)
            certificate = CType(results(3),Certificato)
            ' Lista is rebound to the returned array, so another reference the caller kept to the
            ' array it sent still points at the old contents.
            Lista = CType(results(4),String())
            ' The integer code is read last, after the ByRef outputs have been assigned.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginEnroll(ByVal myUtente As Utente, ByVal version As VERSIONE, ByVal certificate As Certificato, ByVal Lista() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' These parameters are ByVal because the updated values only come back through the
            ' ByRef arguments of EndEnroll.
            Return Me.BeginInvoke("Enroll", New Object() {myUtente, version, certificate, Lista}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndEnroll(ByVal asyncResult As System.IAsyncResult, ByRef myUtente As Utente, ByRef version As VERSIONE, ByRef certificate As Certificato, ByRef Lista() As String) As Integer
            ' Waits for the call started by BeginEnroll and rethrows any error that call raised.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Uses the same index layout as Enroll: 1 to 4 for the by-reference values, 0 for the
            ' code.
            myUtente = CType(results(1),Utente)
            version = CType(results(2),VERSIONE)
            certificate = CType(results(3),Certificato)
            Lista = CType(results(4),String())
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CompletaAttivazione", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CompletaAttivazione(ByVal idDettaglioOrdine As Integer, ByVal serialNumber As String) As Integer
            ' Neither argument is passed by reference, so only the integer result comes back.
            Dim results() As Object = Me.Invoke("CompletaAttivazione", New Object() {idDettaglioOrdine, serialNumber})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginCompletaAttivazione(ByVal idDettaglioOrdine As Integer, ByVal serialNumber As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts CompletaAttivazione without blocking; callback runs on completion.
            Return Me.BeginInvoke("CompletaAttivazione", New Object() {idDettaglioOrdine, serialNumber}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCompletaAttivazione(ByVal asyncResult As System.IAsyncResult) As Integer
            ' Rethrows any failure of the asynchronous call here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Check", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Check() As String
            ' New Object(-1) {} builds an array with zero elements, because Check sends an empty
            ' request.
            Dim results() As Object = Me.Invoke("Check", New Object(-1) {})
            ' The reply carries only a string, which is read from index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginCheck(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends the same empty argument array as Check, without blocking.
            Return Me.BeginInvoke("Check", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCheck(ByVal asyncResult As System.IAsyncResult) As String
            ' Waits for completion, then returns the string from index 0 as Check does.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Utente
        
        '''<remarks/>
        Public user As String
        
        '''<remarks/>
        Public pwd As String
        
        '''<remarks/>
        Public email As String
        
        '''<remarks/>
        Public idDettaglioOrdine As Integer
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Certificato
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public byteCert() As Byte
        
        '''<remarks/>
        Public strCert As String
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum VERSIONE
        
        '''<remarks/>
        MOBILE
        
        '''<remarks/>
        MOBILE_TOKEN
        
        '''<remarks/>
        TOKEN
    End Enum
End Namespace
