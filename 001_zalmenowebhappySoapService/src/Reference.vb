' Calls a SOAP portal over HTTP. HappyPortalService wraps seven document-literal operations, and
' EchoRequest, Categories, Languagies and Therapies are the XML shapes it sends or reads back.
' Each operation comes in three forms that share one operation name string: a blocking call
' through Invoke, a Begin/End pair over BeginInvoke and EndInvoke, and an event-based Async call
' that ends by raising the matching Completed event. The constructor reads the endpoint from
' application settings and replaces the process-wide certificate validation callback, so it runs
' before any call. Every request passes through GetWebRequest, which turns keep-alive off, and
' each reply comes back as the first entry of a results array that is cast to the declared return
' type.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' SoapHttpClientProtocol combines the binding name and namespace declared here with each method's
''' SoapDocumentMethod attribute to build the envelope and SOAPAction. They must match the service's
''' description, or the server will not recognise the operations.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="quinthappySOAPBinding", [Namespace]:="http://soap.example/Portal/SOAP.wsdl")>  _
Public Class HappyPortalService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Each of these completion delegates stays Nothing until the first Async call for its
    ''' operation creates it. After that, the same delegate is reused for every later call to that
    ''' operation on this instance.
    ''' </summary>
    Private EchoRequestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetCategoriesRequestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetTherapiesRequestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ValidateLoginRequestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetTherapyRequestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryQBoxStatusRequestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetLanguageRequestOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Construction sets the endpoint and installs the certificate callback. Both happen before any
    ''' request can be sent, because no method here sends anything earlier.
    ''' </summary>
    Public Sub New()
        MyBase.New
        ' Url is copied from settings once per instance. A later change to the setting affects
        ' only instances created afterwards, unless Url is assigned again.
        Me.Url = My.Settings.zalmeno_happyservice_url
        ' ServerCertificateValidationCallback is a shared property of ServicePointManager.
        ' Creating any instance therefore replaces the previous callback for every HTTPS
        ' connection in the application domain, not just this client's, and each certificate
        ' decision then rests with General.ValidateServerCertificate.
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf General.ValidateServerCertificate
    End Sub
    
    ''' <summary>
    ''' Reads a different setting from the one used for Url. Nothing in this class uses the value to
    ''' send requests; it is only handed to callers.
    ''' </summary>
    Public ReadOnly Property ServerUrl() As String
        Get
            Return My.Settings.zalmeno_happyserver
        End Get
    End Property
    
    ''' <summary>
    ''' Has no per-instance storage. The getter and setter go straight to the shared
    ''' General.APP_PATH, so setting it on one instance changes what every instance, and any other
    ''' code reading General.APP_PATH, sees.
    ''' </summary>
    Public Property ApplicationPath() As String
        Get
            Return General.APP_PATH
        End Get
        Set
            General.APP_PATH = value
        End Set
    End Property
    
    ''' <summary>
    ''' The base class calls this for every request, whether synchronous, Begin/End or event-based,
    ''' before the request is sent.
    ''' </summary>
    Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
        ' The cast assumes an http or https Url. For other schemes MyBase.GetWebRequest returns a
        ' different WebRequest type, and CType would then throw InvalidCastException.
        Dim webRequest As System.Net.HttpWebRequest = CType(MyBase.GetWebRequest(uri),System.Net.HttpWebRequest)
        ' With KeepAlive false, the connection is closed after each response instead of being
        ' pooled. Every call therefore pays for a fresh connect and, over https, a fresh TLS
        ' handshake.
        webRequest.KeepAlive = false
        Return webRequest
    End Function
    
    '''<remarks/>
    Public Event EchoRequestCompleted As EchoRequestCompletedEventHandler
    
    '''<remarks/>
    Public Event GetCategoriesRequestCompleted As GetCategoriesRequestCompletedEventHandler
    
    '''<remarks/>
    Public Event GetTherapiesRequestCompleted As GetTherapiesRequestCompletedEventHandler
    
    '''<remarks/>
    Public Event ValidateLoginRequestCompleted As ValidateLoginRequestCompletedEventHandler
    
    '''<remarks/>
    Public Event GetTherapyRequestCompleted As GetTherapyRequestCompletedEventHandler
    
    '''<remarks/>
    Public Event QueryQBoxStatusRequestCompleted As QueryQBoxStatusRequestCompletedEventHandler
    
    '''<remarks/>
    Public Event GetLanguageRequestCompleted As GetLanguageRequestCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("EchoRequest", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function EchoRequest(<System.Xml.Serialization.XmlElementAttribute("EchoRequest", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ByVal EchoRequest1 As EchoRequest) As <System.Xml.Serialization.XmlElementAttribute("EchoResponse", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> EchoResponse
        ' The string must equal this method's name, because Invoke looks up the method by that
        ' name to read its SOAP and XML attributes. Renaming one without the other breaks the
        ' call. With the Bare style, the single argument is written directly as the EchoRequest
        ' body element. A SOAP fault or HTTP error is thrown as an exception here rather than
        ' returned as Nothing.
        Dim results() As Object = Me.Invoke("EchoRequest", New Object() {EchoRequest1})
        ' The method has no ByRef parameters, so the return value is the only entry in results.
        Return CType(results(0),EchoResponse)
    End Function
    
    '''<remarks/>
    Public Function BeginEchoRequest(ByVal EchoRequest1 As EchoRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same exchange without blocking. The callback runs once it finishes, and
        ' asyncState is carried in the returned IAsyncResult.
        Return Me.BeginInvoke("EchoRequest", New Object() {EchoRequest1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndEchoRequest(ByVal asyncResult As System.IAsyncResult) As EchoResponse
        ' Takes the IAsyncResult from BeginEchoRequest, blocks until the exchange ends, and
        ' rethrows any error raised during it.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),EchoResponse)
    End Function
    
    '''<remarks/>
    Public Overloads Sub EchoRequestAsync(ByVal EchoRequest1 As EchoRequest)
        ' Passing Nothing as userState allows only one pending call of this kind at a time.
        ' InvokeAsync rejects a second outstanding operation that uses the same userState, and
        ' Nothing counts as one shared state.
        Me.EchoRequestAsync(EchoRequest1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub EchoRequestAsync(ByVal EchoRequest1 As EchoRequest, ByVal userState As Object)
        ' The delegate is created on first use and kept in the field, so later calls do not
        ' allocate a new one.
        If (Me.EchoRequestOperationCompleted Is Nothing) Then
            Me.EchoRequestOperationCompleted = AddressOf Me.OnEchoRequestOperationCompleted
        End If
        ' userState identifies this call to CancelAsync and comes back in the event args. The
        ' completion delegate is posted to the SynchronizationContext captured when the call
        ' started, such as the UI thread in Windows Forms.
        Me.InvokeAsync("EchoRequest", New Object() {EchoRequest1}, Me.EchoRequestOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Receives the InvokeCompletedEventArgs built by the base class. EchoRequestCompletedEvent is
    ''' the backing field Visual Basic declares implicitly for the EchoRequestCompleted event. When
    ''' nobody has subscribed, it is Nothing and the outcome, including any error, is dropped
    ''' without notice.
    ''' </summary>
    Private Sub OnEchoRequestOperationCompleted(ByVal arg As Object)
        If (Not (Me.EchoRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Passes Results, Error, Cancelled and UserState through unchanged, with this client
            ' as the sender.
            RaiseEvent EchoRequestCompleted(Me, New EchoRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetCategoriesRequest", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function GetCategoriesRequest(<System.Xml.Serialization.XmlElementAttribute("GetCategoriesRequest", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ByVal GetCategoriesRequest1 As GetCategoriesRequest) As <System.Xml.Serialization.XmlArrayItemAttribute("Category", IsNullable:=false),  _
        System.Xml.Serialization.XmlArrayAttribute("GetCategoriesResponse", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> Categories()
        ' Unlike EchoRequest, the reply is a wrapper element, GetCategoriesResponse, holding
        ' repeated Category elements. XmlArray and XmlArrayItem map that list onto a Categories
        ' array with one entry per Category element, in document order.
        Dim results() As Object = Me.Invoke("GetCategoriesRequest", New Object() {GetCategoriesRequest1})
        Return CType(results(0),Categories())
    End Function
    
    '''<remarks/>
    Public Function BeginGetCategoriesRequest(ByVal GetCategoriesRequest1 As GetCategoriesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same asynchronous start as the blocking call, using the same operation name.
        Return Me.BeginInvoke("GetCategoriesRequest", New Object() {GetCategoriesRequest1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetCategoriesRequest(ByVal asyncResult As System.IAsyncResult) As Categories()
        ' Blocks until the call started by BeginGetCategoriesRequest ends, then casts the single
        ' result to the array type.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Categories())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetCategoriesRequestAsync(ByVal GetCategoriesRequest1 As GetCategoriesRequest)
        ' With Nothing as userState, a second call made while one is still pending is rejected by
        ' InvokeAsync.
        Me.GetCategoriesRequestAsync(GetCategoriesRequest1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetCategoriesRequestAsync(ByVal GetCategoriesRequest1 As GetCategoriesRequest, ByVal userState As Object)
        ' Creates the completion delegate only on the first asynchronous categories call.
        If (Me.GetCategoriesRequestOperationCompleted Is Nothing) Then
            Me.GetCategoriesRequestOperationCompleted = AddressOf Me.OnGetCategoriesRequestOperationCompleted
        End If
        Me.InvokeAsync("GetCategoriesRequest", New Object() {GetCategoriesRequest1}, Me.GetCategoriesRequestOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises GetCategoriesRequestCompleted only when it has subscribers; otherwise the result is
    ''' discarded.
    ''' </summary>
    Private Sub OnGetCategoriesRequestOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetCategoriesRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetCategoriesRequestCompleted(Me, New GetCategoriesRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetTherapiesRequest", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function GetTherapiesRequest(<System.Xml.Serialization.XmlElementAttribute("GetTherapiesRequest", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ByVal GetTherapiesRequest1 As GetTherapiesRequest) As <System.Xml.Serialization.XmlArrayItemAttribute("Therapy", IsNullable:=false),  _
        System.Xml.Serialization.XmlArrayAttribute("GetTherapiesResponse", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> Therapies()
        ' The reply is the GetTherapiesResponse wrapper holding repeated Therapy elements, each
        ' read into one Therapies entry whose date and counter fields follow the rules set in that
        ' class.
        Dim results() As Object = Me.Invoke("GetTherapiesRequest", New Object() {GetTherapiesRequest1})
        Return CType(results(0),Therapies())
    End Function
    
    '''<remarks/>
    Public Function BeginGetTherapiesRequest(ByVal GetTherapiesRequest1 As GetTherapiesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Returns at once; the reply is collected later by EndGetTherapiesRequest.
        Return Me.BeginInvoke("GetTherapiesRequest", New Object() {GetTherapiesRequest1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetTherapiesRequest(ByVal asyncResult As System.IAsyncResult) As Therapies()
        ' Rethrows any fault from the call started by BeginGetTherapiesRequest.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Therapies())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetTherapiesRequestAsync(ByVal GetTherapiesRequest1 As GetTherapiesRequest)
        ' Uses Nothing as userState, so only one such call may be outstanding.
        Me.GetTherapiesRequestAsync(GetTherapiesRequest1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetTherapiesRequestAsync(ByVal GetTherapiesRequest1 As GetTherapiesRequest, ByVal userState As Object)
        ' Creates the therapies completion delegate only once per instance.
        If (Me.GetTherapiesRequestOperationCompleted Is Nothing) Then
            Me.GetTherapiesRequestOperationCompleted = AddressOf Me.OnGetTherapiesRequestOperationCompleted
        End If
        Me.InvokeAsync("GetTherapiesRequest", New Object() {GetTherapiesRequest1}, Me.GetTherapiesRequestOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Marshals the base-class completion into the typed GetTherapiesRequestCompleted event when it
    ''' has listeners.
    ''' </summary>
    Private Sub OnGetTherapiesRequestOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTherapiesRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTherapiesRequestCompleted(Me, New GetTherapiesRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("ValidateLoginRequest", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function ValidateLoginRequest(<System.Xml.Serialization.XmlElementAttribute("ValidateLoginRequest", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ByVal ValidateLoginRequest1 As ValidateLoginRequest) As <System.Xml.Serialization.XmlElementAttribute("ValidateLoginResponse", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ValidateLoginResponse
        ' A single ValidateLoginRequest body element goes out, and a single ValidateLoginResponse
        ' element is expected back, not an array.
        Dim results() As Object = Me.Invoke("ValidateLoginRequest", New Object() {ValidateLoginRequest1})
        Return CType(results(0),ValidateLoginResponse)
    End Function
    
    '''<remarks/>
    Public Function BeginValidateLoginRequest(ByVal ValidateLoginRequest1 As ValidateLoginRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the login check in the background, with callback and asyncState passed to
        ' BeginInvoke.
        Return Me.BeginInvoke("ValidateLoginRequest", New Object() {ValidateLoginRequest1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndValidateLoginRequest(ByVal asyncResult As System.IAsyncResult) As ValidateLoginResponse
        ' Returns the same response object the blocking call would, or throws what it would have
        ' thrown.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),ValidateLoginResponse)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ValidateLoginRequestAsync(ByVal ValidateLoginRequest1 As ValidateLoginRequest)
        ' Delegates with Nothing as userState, so one login check at a time through this overload.
        Me.ValidateLoginRequestAsync(ValidateLoginRequest1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ValidateLoginRequestAsync(ByVal ValidateLoginRequest1 As ValidateLoginRequest, ByVal userState As Object)
        ' Creates the login completion delegate only on the first asynchronous login check.
        If (Me.ValidateLoginRequestOperationCompleted Is Nothing) Then
            Me.ValidateLoginRequestOperationCompleted = AddressOf Me.OnValidateLoginRequestOperationCompleted
        End If
        Me.InvokeAsync("ValidateLoginRequest", New Object() {ValidateLoginRequest1}, Me.ValidateLoginRequestOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Skips creating event args when no handler is attached to ValidateLoginRequestCompleted.
    ''' </summary>
    Private Sub OnValidateLoginRequestOperationCompleted(ByVal arg As Object)
        If (Not (Me.ValidateLoginRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ValidateLoginRequestCompleted(Me, New ValidateLoginRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetTherapyRequest", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function GetTherapyRequest(<System.Xml.Serialization.XmlElementAttribute("GetTherapyRequest", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ByVal GetTherapyRequest1 As GetTherapyRequest) As <System.Xml.Serialization.XmlElementAttribute("GetTherapyResponse", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> GetTherapyResponse
        ' Named like GetTherapiesRequest but returns one GetTherapyResponse element rather than a
        ' list. The operation name string keeps the two apart.
        Dim results() As Object = Me.Invoke("GetTherapyRequest", New Object() {GetTherapyRequest1})
        Return CType(results(0),GetTherapyResponse)
    End Function
    
    '''<remarks/>
    Public Function BeginGetTherapyRequest(ByVal GetTherapyRequest1 As GetTherapyRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same non-blocking start as the other Begin methods, for GetTherapyRequest.
        Return Me.BeginInvoke("GetTherapyRequest", New Object() {GetTherapyRequest1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetTherapyRequest(ByVal asyncResult As System.IAsyncResult) As GetTherapyResponse
        ' Ends only a call begun by BeginGetTherapyRequest; its result is cast to
        ' GetTherapyResponse.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),GetTherapyResponse)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetTherapyRequestAsync(ByVal GetTherapyRequest1 As GetTherapyRequest)
        ' Forwards with Nothing as userState, so one pending call through this overload.
        Me.GetTherapyRequestAsync(GetTherapyRequest1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetTherapyRequestAsync(ByVal GetTherapyRequest1 As GetTherapyRequest, ByVal userState As Object)
        ' Creates the GetTherapyRequest completion delegate only on the first asynchronous call.
        If (Me.GetTherapyRequestOperationCompleted Is Nothing) Then
            Me.GetTherapyRequestOperationCompleted = AddressOf Me.OnGetTherapyRequestOperationCompleted
        End If
        Me.InvokeAsync("GetTherapyRequest", New Object() {GetTherapyRequest1}, Me.GetTherapyRequestOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises GetTherapyRequestCompleted only when something is subscribed.
    ''' </summary>
    Private Sub OnGetTherapyRequestOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTherapyRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTherapyRequestCompleted(Me, New GetTherapyRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("QueryQBoxStatusRequest", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function QueryQBoxStatusRequest(<System.Xml.Serialization.XmlElementAttribute("QueryQBoxStatusRequest", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ByVal QueryQBoxStatusRequest1 As QueryQBoxStatusRequest) As <System.Xml.Serialization.XmlElementAttribute("QueryQBoxStatusResponse", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> QueryQBoxStatusResponse
        ' Sends one QueryQBoxStatusRequest element and reads one QueryQBoxStatusResponse element.
        Dim results() As Object = Me.Invoke("QueryQBoxStatusRequest", New Object() {QueryQBoxStatusRequest1})
        Return CType(results(0),QueryQBoxStatusResponse)
    End Function
    
    '''<remarks/>
    Public Function BeginQueryQBoxStatusRequest(ByVal QueryQBoxStatusRequest1 As QueryQBoxStatusRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the status query asynchronously under the same operation name.
        Return Me.BeginInvoke("QueryQBoxStatusRequest", New Object() {QueryQBoxStatusRequest1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndQueryQBoxStatusRequest(ByVal asyncResult As System.IAsyncResult) As QueryQBoxStatusResponse
        ' Collects the status response, or its error, for the matching Begin call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),QueryQBoxStatusResponse)
    End Function
    
    '''<remarks/>
    Public Overloads Sub QueryQBoxStatusRequestAsync(ByVal QueryQBoxStatusRequest1 As QueryQBoxStatusRequest)
        ' Forwards with Nothing as userState; overlapping calls need distinct states via the other
        ' overload.
        Me.QueryQBoxStatusRequestAsync(QueryQBoxStatusRequest1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub QueryQBoxStatusRequestAsync(ByVal QueryQBoxStatusRequest1 As QueryQBoxStatusRequest, ByVal userState As Object)
        ' Creates the status query completion delegate only on the first asynchronous call.
        If (Me.QueryQBoxStatusRequestOperationCompleted Is Nothing) Then
            Me.QueryQBoxStatusRequestOperationCompleted = AddressOf Me.OnQueryQBoxStatusRequestOperationCompleted
        End If
        Me.InvokeAsync("QueryQBoxStatusRequest", New Object() {QueryQBoxStatusRequest1}, Me.QueryQBoxStatusRequestOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Turns the generic completion into QueryQBoxStatusRequestCompleted when it has subscribers.
    ''' </summary>
    Private Sub OnQueryQBoxStatusRequestOperationCompleted(ByVal arg As Object)
        If (Not (Me.QueryQBoxStatusRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryQBoxStatusRequestCompleted(Me, New QueryQBoxStatusRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("GetLanguageRequest", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function GetLanguageRequest(<System.Xml.Serialization.XmlElementAttribute("GetLanguageRequest", [Namespace]:="http://soap.example/PortalSOAP/1.0#")> ByVal GetLanguageRequest1 As GetLanguageRequest) As <System.Xml.Serialization.XmlArrayAttribute("GetLanguageResponse", [Namespace]:="http://soap.example/PortalSOAP/1.0#"),  _
        System.Xml.Serialization.XmlArrayItemAttribute("Language", IsNullable:=false)> Languagies()
        ' XmlArray and XmlArrayItem are listed in the opposite order from the categories method,
        ' but attribute order has no effect. The wrapper is GetLanguageResponse with repeated
        ' Language items mapped onto Languagies.
        Dim results() As Object = Me.Invoke("GetLanguageRequest", New Object() {GetLanguageRequest1})
        Return CType(results(0),Languagies())
    End Function
    
    '''<remarks/>
    Public Function BeginGetLanguageRequest(ByVal GetLanguageRequest1 As GetLanguageRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begins the language request under the same operation name as the blocking call.
        Return Me.BeginInvoke("GetLanguageRequest", New Object() {GetLanguageRequest1}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetLanguageRequest(ByVal asyncResult As System.IAsyncResult) As Languagies()
        ' Returns the Languagies array from the call started by BeginGetLanguageRequest.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Languagies())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetLanguageRequestAsync(ByVal GetLanguageRequest1 As GetLanguageRequest)
        ' Forwards with Nothing as userState, allowing one outstanding language request.
        Me.GetLanguageRequestAsync(GetLanguageRequest1, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetLanguageRequestAsync(ByVal GetLanguageRequest1 As GetLanguageRequest, ByVal userState As Object)
        ' Creates the language completion delegate only on the first asynchronous language
        ' request.
        If (Me.GetLanguageRequestOperationCompleted Is Nothing) Then
            Me.GetLanguageRequestOperationCompleted = AddressOf Me.OnGetLanguageRequestOperationCompleted
        End If
        Me.InvokeAsync("GetLanguageRequest", New Object() {GetLanguageRequest1}, Me.GetLanguageRequestOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises GetLanguageRequestCompleted only when a handler is attached.
    ''' </summary>
    Private Sub OnGetLanguageRequestOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetLanguageRequestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetLanguageRequestCompleted(Me, New GetLanguageRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending Async call started with this same userState, matched by reference.
        ' Begin/End calls are not tracked by userState and are unaffected.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://soap.example/PortalSOAP/1.0#")>  _
Public Class EchoRequest
    
    ''' <summary>
    ''' Written as the Message child element. When it is Nothing, the element is omitted from the
    ''' request.
    ''' </summary>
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

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://soap.example/PortalSOAP/1.0#")>  _
Public Class Categories
    
    ''' <summary>
    ''' Every field of this class is kept as text, including Catnr and Index. The serializer
    ''' performs no numeric checks, and values arrive exactly as the service sent them.
    ''' </summary>
    Private catnrField As String
    
    ''' <summary>
    ''' Backs the Type property, which is bracketed because Type is a Visual Basic keyword; the XML
    ''' element is still named Type.
    ''' </summary>
    Private typeField As String
    
    Private nameField As String
    
    ''' <summary>
    ''' Held as text like the other fields. Nothing in this class uses it to order the Categories
    ''' array.
    ''' </summary>
    Private sortByField As String
    
    Private indexField As String
    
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
    Public Property [Type]() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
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
    Public Property SortBy() As String
        Get
            Return Me.sortByField
        End Get
        Set
            Me.sortByField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Index() As String
        Get
            Return Me.indexField
        End Get
        Set
            Me.indexField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://soap.example/PortalSOAP/1.0#")>  _
Public Class Languagies
    
    ''' <summary>
    ''' Each Language item gives one Languagies object with these two text values. A missing child
    ''' element leaves its field Nothing.
    ''' </summary>
    Private langCodeField As String
    
    Private langNameField As String
    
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
    Public Property LangName() As String
        Get
            Return Me.langNameField
        End Get
        Set
            Me.langNameField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://soap.example/PortalSOAP/1.0#")>  _
Public Class Therapies
    
    ''' <summary>
    ''' The text fields in this class are not parsed, so a number-like value such as Thpnr is
    ''' compared as a string wherever callers use it.
    ''' </summary>
    Private thpnrField As String
    
    ''' <summary>
    ''' Carries the same kind of Catnr text as the Categories class. Nothing here links the two, so
    ''' any matching between them happens as plain string comparison.
    ''' </summary>
    Private catnrField As String
    
    Private nameField As String
    
    Private linkField As String
    
    Private lizenzField As String
    
    ''' <summary>
    ''' Bracketed in its property for the same keyword reason as in Categories.
    ''' </summary>
    Private typeField As String
    
    Private versionField As String
    
    ''' <summary>
    ''' DataType date on the property means only the calendar date is written and read, and any time
    ''' part is not sent. IsNullable true turns a value without HasValue into an xsi:nil element,
    ''' and a nil element read back becomes an empty Nullable.
    ''' </summary>
    Private launchDateField As System.Nullable(Of Date)
    
    ''' <summary>
    ''' Follows the same date-only and nil rules as the launch date field.
    ''' </summary>
    Private revisionDateField As System.Nullable(Of Date)
    
    ''' <summary>
    ''' A length held as text, so no numeric range is enforced on it.
    ''' </summary>
    Private contentLenField As String
    
    ''' <summary>
    ''' Declared as nonNegativeInteger in the XML but stored as String, so a count larger than any
    ''' Integer or Long still fits. Callers that need arithmetic must parse it themselves.
    ''' </summary>
    Private hitCounterField As String
    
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
    Public Property Catnr() As String
        Get
            Return Me.catnrField
        End Get
        Set
            Me.catnrField = value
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
    Public Property Link() As String
        Get
            Return Me.linkField
        End Get
        Set
            Me.linkField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Lizenz() As String
        Get
            Return Me.lizenzField
        End Get
        Set
            Me.lizenzField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property [Type]() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property LaunchDate() As System.Nullable(Of Date)
        Get
            Return Me.launchDateField
        End Get
        Set
            Me.launchDateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
    Public Property RevisionDate() As System.Nullable(Of Date)
        Get
            Return Me.revisionDateField
        End Get
        Set
            Me.revisionDateField = value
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
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property HitCounter() As String
        Get
            Return Me.hitCounterField
        End Get
        Set
            Me.hitCounterField = value
        End Set
    End Property
End Class
