Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

Namespace wsUpdater
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UpdaterSoap", [Namespace]:="http://tempuri.org/belleno/Updater")>  _
    Public Class Updater
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Default endpoint only. Assigning Url on an instance before a call points it at
            ' another update server.
            Me.Url = Global.Belleno.My.MySettings.Default.Belleno_wsUpdater_Updater
        End Sub
        
        ''' <summary>
        ''' Asks the update server for the newest update file of an edition. versionString is the
        ''' edition ("Office", "Mobile", "Office_Vista", "Trial"), currentVersion the installed
        ''' version ("" for the trial). The reply is a bare file name, or "" when there is nothing
        ''' newer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/belleno/Updater/CheckUpdate", RequestNamespace:="http://tempuri.org/belleno/Updater", ResponseNamespace:="http://tempuri.org/belleno/Updater", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckUpdate(ByVal versionString As String, ByVal currentVersion As String) As String
            ' The array order must follow the parameter list: the values are matched to the
            ' message parts by position. A reply without a CheckUpdateResult element gives
            ' Nothing here, not "".
            Dim results() As Object = Me.Invoke("CheckUpdate", New Object() {versionString, currentVersion})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginCheckUpdate(ByVal versionString As String, ByVal currentVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckUpdate", New Object() {versionString, currentVersion}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCheckUpdate(ByVal asyncResult As System.IAsyncResult) As String
            ' Errors from the call, SOAP faults included, are thrown here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
End Namespace
