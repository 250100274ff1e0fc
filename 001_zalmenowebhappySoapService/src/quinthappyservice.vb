' Defines the message classes and asynchronous-completion types for a SOAP client. Each request
' class holds the values sent for one operation, and each response class holds what comes back.
' XmlSerializer maps their public properties to elements of anonymous types in the service
' namespace. For each asynchronous operation there is a delegate and an AsyncCompletedEventArgs
' subclass. That class keeps the raw results array and exposes its first element, cast to the
' operation's result type, after rethrowing any recorded failure. The classes share no state; each
' instance is filled either by the caller before sending or by the serializer on receipt.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' AnonymousType:=true ties this class to an unnamed schema type inside the namespace, so it has no
''' top-level type name of its own. DebuggerStepThrough makes the debugger skip these one-line
''' accessors when stepping.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class GetCategoriesRequest
    
    ''' <summary>
    ''' QAV appears on every request class in this file, so any code building a request must set it
    ''' for each operation.
    ''' </summary>
    Private qAVField As String
    
    ''' <summary>
    ''' Free text with no length or format check; a Nothing value leaves the element out of the
    ''' serialized request, because the property carries no IsNullable setting.
    ''' </summary>
    Private usernameField As String
    
    Private langCodeField As String
    
    ''' <summary>
    ''' Passed through untouched; any ordering keyword is interpreted only by the service.
    ''' </summary>
    Private sortByField As String
    
    '''<remarks/>
    Public Property QAV() As String
        Get
            ' The accessors are plain pass-throughs with no validation or defaulting, so whatever
            ' the caller assigns, including Nothing or an empty string, is what gets serialized.
            Return Me.qAVField
        End Get
        Set
            Me.qAVField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Username() As String
        Get
            Return Me.usernameField
        End Get
        Set
            Me.usernameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property LangCode() As String
        Get
            Return Me.langCodeField
        End Get
        Set
            Me.langCodeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SortBy() As String
        Get
            Return Me.sortByField
        End Get
        Set
            Me.sortByField = value
        End Set
    End Property
End Class

''' <summary>
''' Carries the single text value of the echo reply. It reaches callers through
''' EchoRequestCompletedEventArgs.Result.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class EchoResponse
    
    Private messageField As String
    
    '''<remarks/>
    Public Property Message() As String
        Get
            Return Me.messageField
        End Get
        Set
            Me.messageField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds the same QAV, Username, LangCode and SortBy fields as GetCategoriesRequest, plus Catnr and
''' Filter to narrow the list. Its asynchronous result is surfaced as a Therapies array.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class GetTherapiesRequest
    
    Private qAVField As String
    
    Private usernameField As String
    
    Private langCodeField As String
    
    ''' <summary>
    ''' Kept as a string rather than a number, so leading zeros or non-numeric text survive
    ''' serialization unchanged.
    ''' </summary>
    Private catnrField As String
    
    ''' <summary>
    ''' Sent verbatim; matching semantics belong to the service, and Nothing omits the element.
    ''' </summary>
    Private filterField As String
    
    Private sortByField As String
    
    '''<remarks/>
    Public Property QAV() As String
        Get
            Return Me.qAVField
        End Get
        Set
            Me.qAVField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Username() As String
        Get
            Return Me.usernameField
        End Get
        Set
            Me.usernameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property LangCode() As String
        Get
            Return Me.langCodeField
        End Get
        Set
            Me.langCodeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Catnr() As String
        Get
            Return Me.catnrField
        End Get
        Set
            Me.catnrField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Filter() As String
        Get
            Return Me.filterField
        End Get
        Set
            Me.filterField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property SortBy() As String
        Get
            Return Me.sortByField
        End Get
        Set
            Me.sortByField = value
        End Set
    End Property
End Class

''' <summary>
''' Unlike the catalogue requests it has no LangCode and adds Authnr and Typ; the reply arrives as
''' ValidateLoginResponse.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class ValidateLoginRequest
    
    Private qAVField As String
    
    Private usernameField As String
    
    ''' <summary>
    ''' The same field appears on GetTherapyRequest, so callers fetching content supply it again
    ''' there.
    ''' </summary>
    Private authnrField As String
    
    Private typField As String
    
    '''<remarks/>
    Public Property QAV() As String
        Get
            Return Me.qAVField
        End Get
        Set
            Me.qAVField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Username() As String
        Get
            Return Me.usernameField
        End Get
        Set
            Me.usernameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Authnr() As String
        Get
            Return Me.authnrField
        End Get
        Set
            Me.authnrField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Typ() As String
        Get
            Return Me.typField
        End Get
        Set
            Me.typField = value
        End Set
    End Property
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class ValidateLoginResponse
    
    ''' <summary>
    ''' Declared nonNegativeInteger in the schema but held as a string, because the serializer maps
    ''' unbounded XML integer types to String. Callers must parse it themselves; for example, "0"
    ''' parses to 0. A very long digit string could overflow Integer.Parse.
    ''' </summary>
    Private loginStatusField As String
    
    ''' <summary>
    ''' Same string-for-nonNegativeInteger mapping as LoginStatus, so it needs the same parsing
    ''' before any comparison.
    ''' </summary>
    Private subscriptionStatusField As String
    
    ''' <summary>
    ''' Nullable because the element is marked IsNullable: an xsi:nil element deserializes to
    ''' Nothing rather than throwing. DataType "date" serializes only the calendar date, so any
    ''' time-of-day part set here is not transmitted.
    ''' </summary>
    Private subscriptionValidToField As System.Nullable(Of Date)
    
    ''' <summary>
    ''' Typed xs:integer rather than nonNegativeInteger, so unlike the status fields a leading minus
    ''' sign is valid here. For example, "-3" parses to -3.
    ''' </summary>
    Private subscriptionDaysLeftField As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property LoginStatus() As String
        Get
            Return Me.loginStatusField
        End Get
        Set
            Me.loginStatusField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property SubscriptionStatus() As String
        Get
            Return Me.subscriptionStatusField
        End Get
        Set
            Me.subscriptionStatusField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property SubscriptionValidTo() As System.Nullable(Of Date)
        Get
            Return Me.subscriptionValidToField
        End Get
        Set
            Me.subscriptionValidToField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
    Public Property SubscriptionDaysLeft() As String
        Get
            Return Me.subscriptionDaysLeftField
        End Get
        Set
            Me.subscriptionDaysLeftField = value
        End Set
    End Property
End Class

''' <summary>
''' Combines identity fields from ValidateLoginRequest (Username, Authnr) with QSerial from
''' QueryQBoxStatusRequest, plus Thpnr and LangCode to pick the item and its language.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class GetTherapyRequest
    
    Private qAVField As String
    
    Private usernameField As String
    
    Private authnrField As String
    
    ''' <summary>
    ''' String identifier matching GetTherapyResponse.Thpnr, which lets a caller pair a reply with
    ''' its request.
    ''' </summary>
    Private thpnrField As String
    
    Private qSerialField As String
    
    Private langCodeField As String
    
    '''<remarks/>
    Public Property QAV() As String
        Get
            Return Me.qAVField
        End Get
        Set
            Me.qAVField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Username() As String
        Get
            Return Me.usernameField
        End Get
        Set
            Me.usernameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Authnr() As String
        Get
            Return Me.authnrField
        End Get
        Set
            Me.authnrField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Thpnr() As String
        Get
            Return Me.thpnrField
        End Get
        Set
            Me.thpnrField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property QSerial() As String
        Get
            Return Me.qSerialField
        End Get
        Set
            Me.qSerialField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property LangCode() As String
        Get
            Return Me.langCodeField
        End Get
        Set
            Me.langCodeField = value
        End Set
    End Property
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class GetTherapyResponse
    
    Private thpnrField As String
    
    Private nameField As String
    
    Private typeField As String
    
    ''' <summary>
    ''' A string, not a number, and nothing in this class compares it with Content.Length, so any
    ''' consistency check is left to the caller.
    ''' </summary>
    Private contentLenField As String
    
    ''' <summary>
    ''' Filled from a base64Binary element. The serializer decodes the text to raw bytes, where
    ''' every 4 base64 characters yield 3 bytes; for example, a 400-character payload without
    ''' padding becomes 300 bytes.
    ''' </summary>
    Private contentField() As Byte
    
    '''<remarks/>
    Public Property Thpnr() As String
        Get
            Return Me.thpnrField
        End Get
        Set
            Me.thpnrField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ContentLen() As String
        Get
            Return Me.contentLenField
        End Get
        Set
            Me.contentLenField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
    Public Property Content() As Byte()
        Get
            ' Returns the stored array itself, so changes made through the returned reference
            ' alter this response's content.
            Return Me.contentField
        End Get
        Set
            Me.contentField = value
        End Set
    End Property
End Class

''' <summary>
''' The smallest request shape besides GetLanguageRequest, with only QAV and QSerial and no user
''' identity.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class QueryQBoxStatusRequest
    
    Private qAVField As String
    
    Private qSerialField As String
    
    '''<remarks/>
    Public Property QAV() As String
        Get
            Return Me.qAVField
        End Get
        Set
            Me.qAVField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property QSerial() As String
        Get
            Return Me.qSerialField
        End Get
        Set
            Me.qSerialField = value
        End Set
    End Property
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class QueryQBoxStatusResponse
    
    ''' <summary>
    ''' Opaque status text; no parsing or allowed-value list is enforced here.
    ''' </summary>
    Private statusField As String
    
    '''<remarks/>
    Public Property Status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
End Class

''' <summary>
''' Carries only QAV; the asynchronous result is an array of Languagies.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.quinthappy.at/quinthappySOAP/1.0#")>  _
Public Class GetLanguageRequest
    
    Private qAVField As String
    
    '''<remarks/>
    Public Property QAV() As String
        Get
            Return Me.qAVField
        End Get
        Set
            Me.qAVField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub EchoRequestCompletedEventHandler(ByVal sender As Object, ByVal e As EchoRequestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class EchoRequestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the raw results from the completed call, with index 0 being the operation's return
    ''' value. The array reference from the constructor is stored as given.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend restricts construction to the same assembly, and the exception, cancellation flag and
    ''' caller state go straight to AsyncCompletedEventArgs.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As EchoResponse
        Get
            ' Throws before the array is touched if the call failed or was cancelled. A recorded
            ' error is rethrown wrapped in TargetInvocationException, and cancellation raises
            ' InvalidOperationException, so handlers should test Error and Cancelled first.
            Me.RaiseExceptionIfNecessary
            ' CType throws InvalidCastException if element 0 is another type, while a Nothing
            ' element is returned as Nothing; an empty array would throw IndexOutOfRangeException.
            Return CType(Me.results(0),EchoResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub GetCategoriesRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetCategoriesRequestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetCategoriesRequestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same layout as the other completion args: index 0 holds the return value for this operation.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Categories()
        Get
            Me.RaiseExceptionIfNecessary
            ' Casts to an array type, so element 0 must be a Categories array or an array of a
            ' derived reference type, or the cast throws.
            Return CType(Me.results(0),Categories())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub GetTherapiesRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetTherapiesRequestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetTherapiesRequestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Stored without copying, so the args see any later change to the array passed in.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Therapies()
        Get
            Me.RaiseExceptionIfNecessary
            ' Rethrows failure first, then casts element 0 to a Therapies array with the same
            ' array-cast rules as the categories result.
            Return CType(Me.results(0),Therapies())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub ValidateLoginRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateLoginRequestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ValidateLoginRequestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Keeps the results reference for the Result property below; nothing else reads it.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As ValidateLoginResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' After the failure check, element 0 is cast to ValidateLoginResponse, whose numeric
            ' fields still arrive as strings for the caller to parse.
            Return CType(Me.results(0),ValidateLoginResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub GetTherapyRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetTherapyRequestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetTherapyRequestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Stores the results for the Result property, which returns the content-carrying response.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As GetTherapyResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' The returned response exposes its byte array directly, so the handler should copy it
            ' if it needs to keep the content unchanged.
            Return CType(Me.results(0),GetTherapyResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub QueryQBoxStatusRequestCompletedEventHandler(ByVal sender As Object, ByVal e As QueryQBoxStatusRequestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryQBoxStatusRequestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Stores the results for the status lookup, read only through Result below.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As QueryQBoxStatusResponse
        Get
            Me.RaiseExceptionIfNecessary
            ' Rethrows a recorded failure or cancellation, otherwise casts element 0 to
            ' QueryQBoxStatusResponse.
            Return CType(Me.results(0),QueryQBoxStatusResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
Public Delegate Sub GetLanguageRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetLanguageRequestCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetLanguageRequestCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Stores the results array for the language-list Result property.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Languagies()
        Get
            Me.RaiseExceptionIfNecessary
            ' Follows the same order as every other Result getter: check for failure, then cast
            ' element 0, here to a Languagies array.
            Return CType(Me.results(0),Languagies())
        End Get
    End Property
End Class
