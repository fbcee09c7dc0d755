Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

Namespace wsMacro
    
    ''' <summary>
    ''' SOAP client proxy of the macro backup service. A backup or restore is one transaction:
    ''' StartTransaction hands out the id that every later call carries, and StopBackup or
    ''' StopRestore closes it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FileSynSoap", [Namespace]:="http://tempuri.org/belleno/FileSyn")>  _
    Public Class FileSyn
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Default endpoint only. Assigning Url on an instance before a call redirects it.
            Me.Url = Global.Belleno.My.MySettings.Default.Belleno_wsMacro_FileSyn
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/StartTransaction", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StartTransaction(ByVal serialNumber As String, ByVal email As String, ByRef idTrans As String) As Boolean
            ' idTrans is sent and comes back in the reply after the result: results(0) is the
            ' Boolean, results(1) the transaction id.
            Dim results() As Object = Me.Invoke("StartTransaction", New Object() {serialNumber, email, idTrans})
            idTrans = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginStartTransaction(ByVal serialNumber As String, ByVal email As String, ByVal idTrans As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StartTransaction", New Object() {serialNumber, email, idTrans}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndStartTransaction(ByVal asyncResult As System.IAsyncResult, ByRef idTrans As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            idTrans = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/PutMacro", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PutMacro(ByVal idTrans As String, ByVal campi As CampiMacro, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal macro() As Byte) As Integer
            Dim results() As Object = Me.Invoke("PutMacro", New Object() {idTrans, campi, macro})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginPutMacro(ByVal idTrans As String, ByVal campi As CampiMacro, ByVal macro() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PutMacro", New Object() {idTrans, campi, macro}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPutMacro(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' The overload with notes. SOAP needs a distinct name per operation, so Invoke looks it up
        ''' by MessageName "PutMacro1", and on the wire it is the operation "PutMacroWithNotes",
        ''' with its own action and wrapper elements.
        ''' </summary>
        <System.Web.Services.WebMethodAttribute(MessageName:="PutMacro1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/PutMacroWithNotes", RequestElementName:="PutMacroWithNotes", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseElementName:="PutMacroWithNotesResponse", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PutMacro(ByVal idTrans As String, ByVal campi As CampiMacro, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal macro() As Byte, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal notes() As Byte) As <System.Xml.Serialization.XmlElementAttribute("PutMacroWithNotesResult")> Integer
            ' The string must be the MessageName above, not the VB name "PutMacro".
            Dim results() As Object = Me.Invoke("PutMacro1", New Object() {idTrans, campi, macro, notes})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginPutMacro1(ByVal idTrans As String, ByVal campi As CampiMacro, ByVal macro() As Byte, ByVal notes() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PutMacro1", New Object() {idTrans, campi, macro, notes}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPutMacro1(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/PutIdentita", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PutIdentita(ByVal idTrans As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal identita() As Byte) As Integer
            Dim results() As Object = Me.Invoke("PutIdentita", New Object() {idTrans, identita})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginPutIdentita(ByVal idTrans As String, ByVal identita() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PutIdentita", New Object() {idTrans, identita}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPutIdentita(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/StopBackup", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StopBackup(ByVal idTrans As String, ByVal numeroMacro As Integer) As Integer
            ' numeroMacro is the number of macros the server accepted in this transaction.
            Dim results() As Object = Me.Invoke("StopBackup", New Object() {idTrans, numeroMacro})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginStopBackup(ByVal idTrans As String, ByVal numeroMacro As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StopBackup", New Object() {idTrans, numeroMacro}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndStopBackup(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/GetIdentita", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetIdentita(ByVal idTrans As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef identita() As Byte) As Integer
            ' results(0) is the result, results(1) the identity bytes (Nothing when the reply has
            ' no identita element).
            Dim results() As Object = Me.Invoke("GetIdentita", New Object() {idTrans, identita})
            identita = CType(results(1),Byte())
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginGetIdentita(ByVal idTrans As String, ByVal identita() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetIdentita", New Object() {idTrans, identita}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetIdentita(ByVal asyncResult As System.IAsyncResult, ByRef identita() As Byte) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            identita = CType(results(1),Byte())
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/GetMacro", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMacro(ByVal idTrans As String, ByVal posizione As Integer, ByRef campi As CampiMacro, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef macro() As Byte, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByRef notes() As Byte) As Integer
            ' posizione counts from 1. results(0) is the result, then the ByRef arguments in
            ' declaration order: campi, macro, notes.
            Dim results() As Object = Me.Invoke("GetMacro", New Object() {idTrans, posizione, campi, macro, notes})
            campi = CType(results(1),CampiMacro)
            macro = CType(results(2),Byte())
            notes = CType(results(3),Byte())
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginGetMacro(ByVal idTrans As String, ByVal posizione As Integer, ByVal campi As CampiMacro, ByVal macro() As Byte, ByVal notes() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMacro", New Object() {idTrans, posizione, campi, macro, notes}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetMacro(ByVal asyncResult As System.IAsyncResult, ByRef campi As CampiMacro, ByRef macro() As Byte, ByRef notes() As Byte) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            campi = CType(results(1),CampiMacro)
            macro = CType(results(2),Byte())
            notes = CType(results(3),Byte())
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/StopRestore", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StopRestore(ByVal idTrans As String) As Integer
            Dim results() As Object = Me.Invoke("StopRestore", New Object() {idTrans})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Function BeginStopRestore(ByVal idTrans As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StopRestore", New Object() {idTrans}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndStopRestore(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/FileSyn/RecuperoInfoBackup", RequestNamespace:="http://tempuri.org/belleno/FileSyn", ResponseNamespace:="http://tempuri.org/belleno/FileSyn", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecuperoInfoBackup(ByVal datiCertificato() As Object, ByRef infoBackup() As Object) As Boolean
            ' Both arrays travel as arrays of anyType, each item carrying its xsi:type.
            ' datiCertificato is (serial number, email); infoBackup comes back as (number of
            ' stored macros, date of the last backup).
            Dim results() As Object = Me.Invoke("RecuperoInfoBackup", New Object() {datiCertificato, infoBackup})
            infoBackup = CType(results(1),Object())
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginRecuperoInfoBackup(ByVal datiCertificato() As Object, ByVal infoBackup() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RecuperoInfoBackup", New Object() {datiCertificato, infoBackup}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndRecuperoInfoBackup(ByVal asyncResult As System.IAsyncResult, ByRef infoBackup() As Object) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            infoBackup = CType(results(1),Object())
            Return CType(results(0),Boolean)
        End Function
    End Class
    
    ''' <summary>
    ''' The description of one macro sent with PutMacro and returned by GetMacro. The field
    ''' types follow CMacro, whose values are copied in and out as they are.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/belleno/FileSyn")>  _
    Public Class CampiMacro
        
        '''<remarks/>
        Public AppName As String
        
        '''<remarks/>
        Public FileName As String
        
        '''<remarks/>
        Public FileSize As Long
        
        '''<remarks/>
        Public MD5 As String
        
        '''<remarks/>
        Public WindowClassName As String
        
        '''<remarks/>
        Public WindowCaption As String
        
        '''<remarks/>
        Public WindowXPosition As Long
        
        '''<remarks/>
        Public WindowYPosition As Long
        
        '''<remarks/>
        Public URL As String
        
        '''<remarks/>
        Public MacroFileName As String
        
        '''<remarks/>
        Public WindowXDim As Long
        
        '''<remarks/>
        Public WindowYDim As Long
        
        '''<remarks/>
        Public WindowStatus As Integer
        
        '''<remarks/>
        Public MacroName As String
        
        '''<remarks/>
        Public MacroTime As Date
        
        '''<remarks/>
        Public FrameName As String
        
        '''<remarks/>
        Public FrameURL As String
        
        '''<remarks/>
        Public IEToolbarSize As Long
    End Class
    
End Namespace
