Imports System.Net
Imports NLog
Imports zalmeno.web.happySoapService

''' <summary>
''' The program's client of the Happy portal. Each request goes through one HappyPortalService (its
''' Url from 001's settings) and turns the portal's answer into the program's own classes. A request
''' that throws is logged, sets LastRequestFailed and returns Nothing (or a failed state).
''' </summary>
Public Class ServiceClient

    Public Enum ClientConnectionState
        ServiceNotAvailable = 0
        ServiceConnected = 1
        ''' <summary>
        ''' The portal answered, but not with the message sent.
        ''' </summary>
        ServiceEchoInvalid = 2
    End Enum
    ''' <summary>
    ''' The portal's QueryQBoxStatus values; unknown when the request failed.
    ''' </summary>
    Public Enum DeviceStates
        unknown = -1
        free = 0
        locked = 1
    End Enum

    ''' <summary>
    ''' A user's login data and the portal's answer to it. ValidLogin needs a valid user and a valid
    ''' subscription; a login not yet checked is neither.
    ''' </summary>
    Public Class UserLogin
        Public Enum LogStates
            valid = 0
            user_invalid = 1
            password_unknown = 2
            user_deleted = 3
        End Enum
        Public Enum SubscriptionStates
            valid = 0
            locked = 1
            notfound = 2
            expired = 3
        End Enum

        Public Property UserName As String = ""
        Public Property UserAuthentication As String = ""
        Public ReadOnly Property LoginState As LogStates = LogStates.user_invalid
        Public ReadOnly Property SubscriptionState As SubscriptionStates = SubscriptionStates.notfound
        Public ReadOnly Property SubscriptionValidTo As Date
        Public ReadOnly Property SubscriptionDaysLeft As Integer

        Public Sub New()
        End Sub
        Public Sub New(ByVal user As String, ByVal auth As String)
            UserName = user
            UserAuthentication = auth
        End Sub
        ''' <summary>
        ''' Filled from ValidateLoginResponse's text fields; a nil SubscriptionValidTo gives Date's default.
        ''' </summary>
        Friend Sub New(ByVal user As String, ByVal auth As String, ByVal answer As ValidateLoginResponse)
            Me.New(user, auth)
            LoginState = CInt(answer.LoginStatus)
            SubscriptionState = CInt(answer.SubscriptionStatus)
            SubscriptionValidTo = answer.SubscriptionValidTo.GetValueOrDefault
            SubscriptionDaysLeft = CInt(answer.SubscriptionDaysLeft)
        End Sub

        ''' <summary>
        ''' Both user name and authentication are given, so a login request can be sent.
        ''' </summary>
        Public ReadOnly Property LoginDataSet As Boolean
            Get
                Return UserName <> "" And UserAuthentication <> ""
            End Get
        End Property
        Public ReadOnly Property ValidLogin As Boolean
            Get
                Return LoginState = LogStates.valid And SubscriptionState = SubscriptionStates.valid
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised by InitServiceConnection(True) with whether the portal answered.
    ''' </summary>
    Public Event ServiceAvailable_StatusChanged(ByVal available As Boolean)

    ''' <summary>
    ''' The version of the portal's interface (the 1.0 of its namespaces), sent as QAV.
    ''' </summary>
    Private Const InterfaceVersion As String = "1"

    Private logger As Logger = LogManager.GetCurrentClassLogger()
    Private _service As New HappyPortalService With {.ApplicationPath = AppDomain.CurrentDomain.BaseDirectory}
    ''' <summary>
    ''' The UI language until InitServiceCulture finds it missing among the portal's languages.
    ''' </summary>
    Private _langCode As String = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName

    Public ReadOnly Property CultureCount As Integer
    Public ReadOnly Property LastRequestFailed As Boolean
    ''' <summary>
    ''' Proxy settings, applied by the next InitServiceConnection. ProxyUrl is "host:port".
    ''' </summary>
    Public Property UseProxySettings As Boolean
    Public Property ProxyUrl As String = ""
    Public Property ProxyUser As String = ""
    Public Property ProxyPassword As String = ""

    ''' <summary>
    ''' Applies the proxy settings and sends an echo. With notify, ServiceAvailable_StatusChanged
    ''' tells the outcome.
    ''' </summary>
    Public Function InitServiceConnection(ByVal notify As Boolean) As ClientConnectionState
        Dim message As String = "zalmeno.happy " & Date.Now.Ticks
        Dim answer As EchoResponse = Request(Function()
                                                 _service.Proxy = If(UseProxySettings, New WebProxy(ProxyUrl) With {.Credentials = If(ProxyUser = "", Nothing, New NetworkCredential(ProxyUser, ProxyPassword))}, Nothing)
                                                 Return _service.EchoRequest(New EchoRequest With {.Message = message})
                                             End Function)
        Dim state As ClientConnectionState = ClientConnectionState.ServiceNotAvailable
        If answer IsNot Nothing Then
            If answer.Message = message Then
                state = ClientConnectionState.ServiceConnected
            Else
                state = ClientConnectionState.ServiceEchoInvalid
                _LastRequestFailed = True
            End If
        End If
        If notify Then RaiseEvent ServiceAvailable_StatusChanged(state = ClientConnectionState.ServiceConnected)
        Return state
    End Function

    ''' <summary>
    ''' Counts the portal's languages and keeps the UI language if the portal has it, else its first.
    ''' </summary>
    Public Sub InitServiceCulture()
        Dim languages As Languagies() = Request(Function() _service.GetLanguageRequest(New GetLanguageRequest With {.QAV = InterfaceVersion}))
        If languages IsNot Nothing AndAlso languages.Length > 0 Then
            _CultureCount = languages.Length
            If Not languages.Any(Function(l) l.LangCode = _langCode) Then _langCode = languages(0).LangCode
        End If
    End Sub

    Public Function RequestDeviceState(ByVal serial As String) As DeviceStates
        Return Request(Function() CType(CInt(_service.QueryQBoxStatusRequest(New QueryQBoxStatusRequest With {.QAV = InterfaceVersion, .QSerial = serial}).Status), DeviceStates), DeviceStates.unknown)
    End Function

    ''' <summary>
    ''' The categories in the order the portal sorts them by sort.
    ''' </summary>
    Public Function RequestCategories(ByVal user As String, ByVal sort As CategoryList.SortByOrder) As CategoryItem()
        Return Request(Function() Array.ConvertAll(If(_service.GetCategoriesRequest(New GetCategoriesRequest With {.QAV = InterfaceVersion, .Username = user, .LangCode = _langCode, .SortBy = CInt(sort).ToString}), New Categories() {}),
                                                   Function(c) New CategoryItem(CInt(c.Catnr), CInt(c.Type), c.Name, CInt(c.SortBy), CInt(c.Index))))
    End Function

    ''' <summary>
    ''' The therapies of category catnr, as listed (no content yet: ExpectedContentLength tells its size).
    ''' </summary>
    Public Function RequestTherapies(ByVal user As String, ByVal catnr As Integer, ByVal sort As CategoryItem.SortByOrder) As TherapyItem()
        Return Request(Function() Array.ConvertAll(If(_service.GetTherapiesRequest(New GetTherapiesRequest With {.QAV = InterfaceVersion, .Username = user, .LangCode = _langCode, .Catnr = catnr.ToString, .Filter = "", .SortBy = CInt(sort).ToString}), New Therapies() {}),
                                                   Function(t) New TherapyItem(CInt(t.Thpnr)) With {.CatNumber = CInt(t.Catnr), .Name = t.Name, .InfoLink = If(t.Link, ""), .License = CInt(t.Lizenz), .ContentType = CInt(t.Type),
                                                       .Version = CInt(t.Version), .LaunchDate = t.LaunchDate.GetValueOrDefault, .RevisionDate = t.RevisionDate.GetValueOrDefault, .ExpectedContentLength = CInt(t.ContentLen), .HitCounter = CInt(t.HitCounter)}))
    End Function

    ''' <summary>
    ''' The program file of therapy thpnr for the box serial; without Content when the portal withholds it.
    ''' </summary>
    Public Function RequestTherapyData(ByVal user As String, ByVal auth As String, ByVal thpnr As Integer, ByVal serial As String) As TherapyData
        Return Request(Function()
                           Dim answer As GetTherapyResponse = _service.GetTherapyRequest(New GetTherapyRequest With {.QAV = InterfaceVersion, .Username = user, .Authnr = auth, .Thpnr = thpnr.ToString, .QSerial = serial, .LangCode = _langCode})
                           Return New TherapyData With {.Number = CInt(answer.Thpnr), .Name = answer.Name, .ContentType = CInt(answer.Type), .Content = answer.Content}
                       End Function)
    End Function

    ''' <summary>
    ''' typ: 0 the master account check, 1 a user's login.
    ''' </summary>
    Public Function RequestLoginStatus(ByVal user As String, ByVal auth As String, ByVal typ As Integer) As UserLogin
        Return Request(Function() New UserLogin(user, auth, _service.ValidateLoginRequest(New ValidateLoginRequest With {.QAV = InterfaceVersion, .Username = user, .Authnr = auth, .Typ = typ.ToString})))
    End Function

    Private Function Request(Of T)(ByVal send As Func(Of T), Optional ByVal failed As T = Nothing) As T
        _LastRequestFailed = False
        Try
            Return send()
        Catch ex As Exception
            _LastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
            Return failed
        End Try
    End Function
End Class
