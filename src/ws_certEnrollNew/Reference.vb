Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ws_certEnrollNew
    
    ''' <summary>
    ''' SOAP client proxy. The action and element names, including their spaces, must match the
    ''' service exactly, or the request will not be matched.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AutoEnrollSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class AutoEnroll
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first so the protocol's defaults are in place before the
            ' endpoint is assigned. The Url lives on this instance, so every later call on the
            ' object goes to whichever endpoint was last set.
            MyBase.New
            ' Default endpoint. Setting Url before a call redirects it.
            Me.Url = Global.Belleno.My.MySettings.Default.Belleno_ws_certEnrollNew_AutoEnroll
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Rilascia un CER o un PFX secondo la versione tramite CL e Emailrif " & _
            "del cliente", RequestElementName:="Rilascia un CER o un PFX secondo la versione tramite CL e Email"& _ 
            "rif del cliente", RequestNamespace:="http://tempuri.org/", ResponseElementName:="Rilascia un CER o un PFX secondo la versione tramite CL e Email"& _ 
            "rif del clienteResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Enroll(  _
                    ByVal codicelicenza As String,  _
                    ByVal Emailrif As String,  _
                    ByRef version As VERSIONE,  _
                    ByRef certificate As Certificato,  _
                    ByRef Lista() As String,  _
                    ByRef IDDettaglioordine As Integer) As <System.Xml.Serialization.XmlElementAttribute("Rilascia un CER o un PFX secondo la versione tramite CL e Emailrif del cliente"& _ 
                "Result")> Integer
            ' results(0) is the return value. The ByRef parameters follow in declaration order at
            ' 1..4; the two ByVal inputs are not echoed back.
            Dim results() As Object = Me.Invoke("Enroll", New Object() {codicelicenza, Emailrif, version, certificate, Lista, IDDettaglioordine})
            ' Each ByRef argument is overwritten with the value from the response, so whatever the
            ' caller passed in for version, certificate, Lista and IDDettaglioordine is replaced
            ' once Invoke returns. If Invoke throws, these assignments never run and the caller's
            ' variables keep their earlier values.
            version = CType(results(1),VERSIONE)
            ' The certificate arrives as a Certificato, whose byteCert field travels on the wire
            ' as base64 and whose strCert field is plain text. Which of the two the service fills
            ' is not decided here.
            certificate = CType(results(2),Certificato)
            ' Lista is replaced by the string array read from the response rather than being
            ' updated element by element, so a caller holding the array it passed in does not see
            ' the new contents through that reference.
            Lista = CType(results(3),String())
            ' CType unboxes the returned object. It fails with a cast error if the slot does not
            ' hold an Integer.
            IDDettaglioordine = CType(results(4),Integer)
            ' The return value is read only after all four outputs are assigned, so the caller's
            ' variables are already updated by the time the integer result is returned.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginEnroll(  _
                    ByVal codicelicenza As String,  _
                    ByVal Emailrif As String,  _
                    ByVal version As VERSIONE,  _
                    ByVal certificate As Certificato,  _
                    ByVal Lista() As String,  _
                    ByVal IDDettaglioordine As Integer,  _
                    ByVal callback As System.AsyncCallback,  _
                    ByVal asyncState As Object) As System.IAsyncResult
            ' The ByRef values of Enroll go in here by value; the updated values come back only
            ' through EndEnroll.
            Return Me.BeginInvoke("Enroll", New Object() {codicelicenza, Emailrif, version, certificate, Lista, IDDettaglioordine}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndEnroll(  _
                    ByVal asyncResult As System.IAsyncResult,  _
                    ByRef version As VERSIONE,  _
                    ByRef certificate As Certificato,  _
                    ByRef Lista() As String,  _
                    ByRef IDDettaglioordine As Integer) As Integer
            ' Same layout as the synchronous call: index 0 is the result, then version,
            ' certificate, Lista and IDDettaglioordine.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' EndEnroll needs the IAsyncResult that BeginEnroll returned. EndInvoke waits for the
            ' response if it has not arrived yet and raises any error from the call here, before
            ' the ByRef outputs are assigned.
            version = CType(results(1),VERSIONE)
            certificate = CType(results(2),Certificato)
            Lista = CType(results(3),String())
            IDDettaglioordine = CType(results(4),Integer)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CompletaAttivazione", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CompletaAttivazione(ByVal idDettaglioOrdine As Integer, ByVal serialNumber As String) As Integer
            ' Only the integer result comes back; neither argument is returned.
            Dim results() As Object = Me.Invoke("CompletaAttivazione", New Object() {idDettaglioOrdine, serialNumber})
            ' Index 0 is the only slot read; CType unboxes it to the Integer the caller receives.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginCompletaAttivazione(ByVal idDettaglioOrdine As Integer, ByVal serialNumber As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The arguments are placed in the same order as in the synchronous call, because the
            ' operation's parameters are matched by position. The callback, if given, receives the
            ' IAsyncResult that must be passed to EndCompletaAttivazione.
            Return Me.BeginInvoke("CompletaAttivazione", New Object() {idDettaglioOrdine, serialNumber}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCompletaAttivazione(ByVal asyncResult As System.IAsyncResult) As Integer
            ' This completes the request started by BeginCompletaAttivazione, blocking until the
            ' response is available. Any error raised by the call surfaces here rather than in the
            ' Begin method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The integer result is unboxed from index 0, just as in the synchronous form.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Check", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Check() As String
            ' Empty argument array: the Check operation takes no parameters.
            Dim results() As Object = Me.Invoke("Check", New Object(-1) {})
            ' The single return value is cast straight to String with no further conversion or
            ' checking.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginCheck(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The empty argument array matches the parameterless Check operation, as in the
            ' synchronous form. The callback and asyncState are handed on unchanged.
            Return Me.BeginInvoke("Check", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCheck(ByVal asyncResult As System.IAsyncResult) As String
            ' This pairs with BeginCheck and waits for the response if needed. Any error from the
            ' service is raised here rather than in BeginCheck.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As in Check, only index 0 is read from the results array and cast to String.
            Return CType(results(0),String)
        End Function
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
