Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

Namespace ws_ProvisioningBelleno
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VericaCodiceResult
        
        ''' <summary>
        ''' Reply to a code check, bound by XmlSerializer in the namespace set on the class. Each
        ''' public property maps to the element with its exact name and casing. Renaming one means
        ''' that element is no longer read from the reply.
        ''' </summary>
        Private resultField As Integer
        
        ''' <summary>
        ''' Holds the service's message text beside the numeric result. Nothing in this class ties
        ''' the two together, so success is read from result, and this is message text only. It
        ''' stays Nothing if the element is absent.
        ''' </summary>
        Private resultDescriptionField As String
        
        ''' <summary>
        ''' Kept as a plain String, so whatever identifier text the service sends passes through
        ''' without parsing or format checks. It stays Nothing when the reply omits the element.
        ''' </summary>
        Private sfCodiceIDField As String
        
        ''' <summary>
        ''' The casing differs from sfCodiceID ("Id" here, "ID" there). Element matching is
        ''' case-sensitive, so both property names must keep their exact spelling or one value
        ''' silently stops arriving.
        ''' </summary>
        Private sfProductIdField As String
        
        ''' <summary>
        ''' If the reply has no element for this value, the Integer stays 0, so an absent count
        ''' cannot be told apart from a real 0.
        ''' </summary>
        Private numAttivazioniField As Integer
        
        '''<remarks/>
        Public Property result() As Integer
            Get
                ' Returns the stored code with no validation. An unset Integer is 0, so a reply
                ' with no result element reads the same as one that sent 0.
                Return Me.resultField
            End Get
            Set
                ' XmlSerializer binds only public read/write properties. Removing this setter
                ' would make the result element be skipped when the reply is read.
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property resultDescription() As String
            Get
                ' Returns Nothing when the reply had no resultDescription element. It returns an
                ' empty string when the element was present but empty.
                Return Me.resultDescriptionField
            End Get
            Set
                ' Set from the element's text during deserialization, and kept exactly as
                ' received.
                Me.resultDescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property sfCodiceID() As String
            Get
                ' Returns Nothing if the reply did not include the element.
                Return Me.sfCodiceIDField
            End Get
            Set
                ' Needed for XmlSerializer to fill the value. A read-only property would be
                ' ignored.
                Me.sfCodiceIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property sfProductId() As String
            Get
                ' Returns the text exactly as deserialized, or Nothing when the element is absent.
                Return Me.sfProductIdField
            End Get
            Set
                ' Public setter required by XmlSerializer to populate the property from the reply.
                Me.sfProductIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property numAttivazioni() As Integer
            Get
                ' Example: a reply carrying numAttivazioni with text 3 returns 3 here; a reply
                ' without the element returns 0.
                Return Me.numAttivazioniField
            End Get
            Set
                ' XmlSerializer parses the element text as an integer. Non-numeric text makes the
                ' whole deserialization fail rather than leaving only this property unset.
                Me.numAttivazioniField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ChacheAttivazione
        
        ''' <summary>
        ''' Cache record returned by both LoadChacheCLPAK and LoadChacheCLEmail. Any change must
        ''' still fit both replies. Element names follow the public property names, such as
        ''' CodiceLicenza, PAK and CambioCL, not the private field names.
        ''' </summary>
        Private resultField As Integer
        
        ''' <summary>
        ''' Message text that accompanies result. It stays Nothing when absent and is an empty
        ''' string when the element is present but empty.
        ''' </summary>
        Private resultDescriptionField As String
        
        ''' <summary>
        ''' Both load operations deliver the license code here. A record with no such element leaves
        ''' it Nothing, so callers reading it should allow for that.
        ''' </summary>
        Private codiceLicenzaField As String
        
        ''' <summary>
        ''' Only the property name PAK decides the element name, so this field's casing can change
        ''' freely, but the property's cannot.
        ''' </summary>
        Private pAKField As String
        
        ''' <summary>
        ''' Stored as text with no format check on the address. It is Nothing if the reply did not
        ''' carry it.
        ''' </summary>
        Private emailRifField As String
        
        ''' <summary>
        ''' Plain text from the reply. It is Nothing when missing.
        ''' </summary>
        Private nomeField As String
        
        ''' <summary>
        ''' Plain text from the reply. It is Nothing when missing.
        ''' </summary>
        Private cognomeField As String
        
        ''' <summary>
        ''' Stays 0 when the reply has no oldIDCli element.
        ''' </summary>
        Private oldIDCliField As Integer
        
        ''' <summary>
        ''' A String, not a Boolean, so the service's text is kept verbatim. Code testing it must
        ''' compare text, and a Nothing value from a missing element must be handled separately.
        ''' </summary>
        Private cambioCLField As String
        
        '''<remarks/>
        Public Property result() As Integer
            Get
                ' Compare against Attivazione.ResultCache. The enum's underlying type is Integer,
                ' so the comparison needs no cast. Example: -1 matches DataNotFound, and 0 matches
                ' OK, which is also what a missing element yields.
                Return Me.resultField
            End Get
            Set
                ' Filled by XmlSerializer from the result element. Values outside the ResultCache
                ' members are stored unchanged.
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property resultDescription() As String
            Get
                ' Returns Nothing when the element was absent.
                Return Me.resultDescriptionField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.resultDescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodiceLicenza() As String
            Get
                ' Returns the license code text, or Nothing if the reply had none.
                Return Me.codiceLicenzaField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the CodiceLicenza element.
                Me.codiceLicenzaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PAK() As String
            Get
                ' Returns the stored text unchanged, or Nothing when the element was absent.
                Return Me.pAKField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the PAK element.
                Me.pAKField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EmailRif() As String
            Get
                ' Returns Nothing if the reply carried no EmailRif element.
                Return Me.emailRifField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the EmailRif element.
                Me.emailRifField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.nomeField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the Nome element.
                Me.nomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Cognome() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.cognomeField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the Cognome element.
                Me.cognomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property oldIDCli() As Integer
            Get
                ' Example: an oldIDCli element with text 42 reads as 42. A reply without it reads
                ' as 0, which cannot be told apart from a real id of 0.
                Return Me.oldIDCliField
            End Get
            Set
                ' Element text is parsed as an integer. Non-numeric text fails the whole
                ' deserialization.
                Me.oldIDCliField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CambioCL() As String
            Get
                ' Returns the raw text. It is Nothing if the element was absent.
                Return Me.cambioCLField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the CambioCL element.
                Me.cambioCLField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegistazioneResult
        
        ''' <summary>
        ''' Returned by both RegistraAnagrafica and RecuperaAnagrafica, so this one type must keep
        ''' matching both replies.
        ''' </summary>
        Private resultField As Integer
        
        ''' <summary>
        ''' Message text paired with result. Success should be read from result, which is compared
        ''' with Attivazione.ResultReg.
        ''' </summary>
        Private resultDescriptionField As String
        
        ''' <summary>
        ''' Lowercase property names in this class (nome, cognome) differ from Nome and Cognome in
        ''' ChacheAttivazione. Element names are case-sensitive, so the two classes cannot share
        ''' element spellings.
        ''' </summary>
        Private nomeField As String
        
        ''' <summary>
        ''' Plain text from the reply. It is Nothing when missing.
        ''' </summary>
        Private cognomeField As String
        
        ''' <summary>
        ''' Plain text from the reply. It is Nothing when missing.
        ''' </summary>
        Private usernameField As String
        
        ''' <summary>
        ''' Holds the password text as the service sent it. The class is marked Serializable, so
        ''' this field is included whenever an instance is serialized.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' Stored as text with no format check. It is Nothing when missing.
        ''' </summary>
        Private emailField As String
        
        ''' <summary>
        ''' A String kept as the service sent it. It is Nothing when the element is absent.
        ''' </summary>
        Private sfIDField As String
        
        ''' <summary>
        ''' Separate from sfID. Each property binds only to its own element name, so the two values
        ''' never fill each other.
        ''' </summary>
        Private sfIDAccountField As String
        
        ''' <summary>
        ''' Stays 0 when the reply has no IDClienteSQL element, which reads the same as an id of 0.
        ''' </summary>
        Private iDClienteSQLField As Integer
        
        '''<remarks/>
        Public Property result() As Integer
            Get
                ' Compare with Attivazione.ResultReg.OK, which is 0. An unset Integer is also 0,
                ' so a reply missing the result element compares equal to OK.
                Return Me.resultField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the result element.
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property resultDescription() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.resultDescriptionField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.resultDescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property nome() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.nomeField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.nomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property cognome() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.cognomeField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.cognomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property username() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.usernameField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.usernameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property password() As String
            Get
                ' Returns the stored text exactly as deserialized, with no transformation in this
                ' class.
                Return Me.passwordField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property email() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.emailField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property sfID() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.sfIDField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.sfIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property sfIDAccount() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.sfIDAccountField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.sfIDAccountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IDClienteSQL() As Integer
            Get
                ' Example: an element with text 15 reads as 15. A missing element reads as 0.
                Return Me.iDClienteSQLField
            End Get
            Set
                ' Element text is parsed as an integer. Non-numeric text fails the whole
                ' deserialization.
                Me.iDClienteSQLField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/ws_ProvisioningBelleno/Attivazione"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VericaEmailResult
        
        ''' <summary>
        ''' Reply to an email check. CodiceAssociato stays Nothing if its element is missing.
        ''' </summary>
        Private resultField As Integer
        
        ''' <summary>
        ''' Message text beside result. It stays Nothing when absent.
        ''' </summary>
        Private resultDescriptionField As String
        
        ''' <summary>
        ''' String fields left unset by the reply remain Nothing, not an empty string.
        ''' </summary>
        Private codiceAssociatoField As String
        
        '''<remarks/>
        Public Property result() As Integer
            Get
                ' Returns the code as received, and 0 when the element is missing. This class has
                ' no enum of its own to compare against.
                Return Me.resultField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the result element.
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property resultDescription() As String
            Get
                ' Returns Nothing if the element was absent.
                Return Me.resultDescriptionField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the element.
                Me.resultDescriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodiceAssociato() As String
            Get
                ' Returns Nothing when the reply has no CodiceAssociato element. Callers must
                ' check before using the text.
                Return Me.codiceAssociatoField
            End Get
            Set
                ' Public setter so XmlSerializer can bind the CodiceAssociato element.
                Me.codiceAssociatoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificaCodiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw values from the finished call. Every completion class here keeps this
        ''' array and reads only its first element.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create instances. Error, cancellation and user
        ''' state are kept by AsyncCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Hands error, cancelled flag and user state to the base class, which
            ' RaiseExceptionIfNecessary later reads.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference. Result indexes it only after the base check, so a failed
            ' or cancelled call never reaches the index. A successful call with a Nothing array
            ' would raise NullReferenceException there instead.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As VericaCodiceResult
            Get
                ' A call that failed rethrows its error here, wrapped in
                ' TargetInvocationException. A cancelled call throws InvalidOperationException.
                ' Completion handlers should check Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Only index 0, the operation's return value, is read. A value of another runtime
                ' type raises InvalidCastException here.
                Return CType(Me.results(0),VericaCodiceResult)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificaEmailRifCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read by Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the error and cancellation that Result checks before reading
            ' the array.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array. It is indexed only after RaiseExceptionIfNecessary passes.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As VericaEmailResult
            Get
                ' Reading Result after a failed or cancelled call throws instead of returning
                ' Nothing, as in the other completion classes.
                Me.RaiseExceptionIfNecessary
                ' Wrong runtime types raise InvalidCastException.
                Return CType(Me.results(0),VericaEmailResult)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegistraAnagraficaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The error and cancelled flag kept here make Result throw instead of returning.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As RegistazioneResult
            Get
                ' Throws first when the call failed or was cancelled, so the cast below only runs
                ' for a completed call.
                Me.RaiseExceptionIfNecessary
                ' Registration completion. It shares RegistazioneResult with the
                ' RecuperaAnagrafica completion.
                Return CType(Me.results(0),RegistazioneResult)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RecuperaAnagraficaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As RegistazioneResult
            Get
                ' Throws on a stored error or cancellation before the array is touched.
                Me.RaiseExceptionIfNecessary
                ' Same result type as RegistraAnagraficaCompletedEventArgs.Result.
                Return CType(Me.results(0),RegistazioneResult)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AttivaCodiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws on a stored error or cancellation before any value is read.
                Me.RaiseExceptionIfNecessary
                ' If results(0) is Nothing, CType gives 0 rather than throwing, so a missing
                ' result reads as 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GeneraProductActivationKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws first on a failed or cancelled call. The String cast then runs only for a
                ' completed call.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result passes through as Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SaveChacheCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Check Error and Cancelled first, because this throws in both cases.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result converts to False rather than throwing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadChacheCLPAKCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ChacheAttivazione
            Get
                ' Throws on a stored error or cancellation. A Nothing element 0 then comes back as
                ' Nothing rather than an empty record.
                Me.RaiseExceptionIfNecessary
                ' The same record type also comes back from LoadChacheCLEmail.
                Return CType(Me.results(0),ChacheAttivazione)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DELChacheEmailCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws on a stored error or cancellation before the Integer conversion runs.
                Me.RaiseExceptionIfNecessary
                ' Nothing here converts to 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoadChacheCLEmailCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ChacheAttivazione
            Get
                ' Throws on a stored error or cancellation before the record cast runs.
                Me.RaiseExceptionIfNecessary
                ' Same record type as LoadChacheCLPAKCompletedEventArgs.Result.
                Return CType(Me.results(0),ChacheAttivazione)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendEmailPAKCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on a stored error or cancellation before the Boolean conversion runs.
                Me.RaiseExceptionIfNecessary
                ' Nothing converts to False, so it cannot be told apart from a reply of False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InviaCredenzialiCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws first on error or cancellation. The Integer then compares with
                ' Attivazione.EmailCL, where 0 is Errore.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result reads as 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InviaCLfromChacheCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws first on error or cancellation. Example: a returned 2 matches
                ' EmailCL.CLNOTfound.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result reads as 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CompletAttivazioneCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on a stored error or cancellation before the Boolean conversion runs.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InviaAttivazioneCompletaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws on a stored error or cancellation before the Integer conversion runs.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result reads as 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class findIDCLIbyCLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws on a stored error or cancellation before the Integer conversion runs.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result reads as 0, which looks like a real id of 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getEmailRIFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on a stored error or cancellation before the String cast runs.
                Me.RaiseExceptionIfNecessary
                ' Nothing is returned unchanged when the reply carries no value.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AggiornaUtenzaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on a stored error or cancellation before the String cast runs.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result passes through as Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResetOrdineCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, so instances come only from code in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array for Result to read after the base check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on a stored error or cancellation before the Boolean conversion runs.
                Me.RaiseExceptionIfNecessary
                ' A Nothing result reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    Public Delegate Sub VerificaCodiceCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaCodiceCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub VerificaEmailRifCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaEmailRifCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub RegistraAnagraficaCompletedEventHandler(ByVal sender As Object, ByVal e As RegistraAnagraficaCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub RecuperaAnagraficaCompletedEventHandler(ByVal sender As Object, ByVal e As RecuperaAnagraficaCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub AttivaCodiceCompletedEventHandler(ByVal sender As Object, ByVal e As AttivaCodiceCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub GeneraProductActivationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GeneraProductActivationKeyCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SaveChacheCompletedEventHandler(ByVal sender As Object, ByVal e As SaveChacheCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub LoadChacheCLPAKCompletedEventHandler(ByVal sender As Object, ByVal e As LoadChacheCLPAKCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub DELChacheEmailCompletedEventHandler(ByVal sender As Object, ByVal e As DELChacheEmailCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub LoadChacheCLEmailCompletedEventHandler(ByVal sender As Object, ByVal e As LoadChacheCLEmailCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub SendEmailPAKCompletedEventHandler(ByVal sender As Object, ByVal e As SendEmailPAKCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub InviaCredenzialiCompletedEventHandler(ByVal sender As Object, ByVal e As InviaCredenzialiCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub InviaCLfromChacheCompletedEventHandler(ByVal sender As Object, ByVal e As InviaCLfromChacheCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub CompletAttivazioneCompletedEventHandler(ByVal sender As Object, ByVal e As CompletAttivazioneCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub InviaAttivazioneCompletaCompletedEventHandler(ByVal sender As Object, ByVal e As InviaAttivazioneCompletaCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub findIDCLIbyCLCompletedEventHandler(ByVal sender As Object, ByVal e As findIDCLIbyCLCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub getEmailRIFCompletedEventHandler(ByVal sender As Object, ByVal e As getEmailRIFCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub AggiornaUtenzaCompletedEventHandler(ByVal sender As Object, ByVal e As AggiornaUtenzaCompletedEventArgs)
    
    '''<remarks/>
    Public Delegate Sub ResetOrdineCompletedEventHandler(ByVal sender As Object, ByVal e As ResetOrdineCompletedEventArgs)
    
    Partial Public Class Attivazione
        
        '''<remarks>result di ChacheAttivazione</remarks>
        Public Enum ResultCache
            ''' <summary>
            ''' Equals the default of an unset Integer. A ChacheAttivazione whose reply lacked a
            ''' result element therefore also compares equal to OK.
            ''' </summary>
            OK = 0
            ''' <summary>
            ''' Example: a result of -1 matches DataNotFound. A value such as -2 still converts to
            ''' ResultCache with CType without error, but matches no member, and its ToString gives
            ''' "-2".
            ''' </summary>
            DataNotFound = -1
        End Enum
        
        '''<remarks>result di RegistazioneResult</remarks>
        Public Enum ResultReg
            ''' <summary>
            ''' This is the only member. Equality with OK can be tested by name, and every nonzero
            ''' result falls outside the enum as an unnamed value.
            ''' </summary>
            OK = 0
        End Enum
        
        '''<remarks>Esito di InviaCLfromChache e InviaCredenziali</remarks>
        Public Enum EmailCL
            ''' <summary>
            ''' The Integer Results of the InviaCredenziali and InviaCLfromChache completions turn a
            ''' Nothing value into 0, so a missing result compares equal to Errore.
            ''' </summary>
            Errore = 0
            ''' <summary>
            ''' Example: a returned 1 matches ErroreImprevisto.
            ''' </summary>
            ErroreImprevisto = 1
            ''' <summary>
            ''' Example: a returned 2 matches CLNOTfound. A value of 3 or more converts to EmailCL
            ''' without error but has no member name.
            ''' </summary>
            CLNOTfound = 2
        End Enum
    End Class
    
End Namespace
