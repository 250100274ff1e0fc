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

#Region " private members"
        Private _UserName As String = ""
        Private _UserAuthentication As String = ""
        Private _LoginState As LogStates = LogStates.user_invalid
        Private _SubscriptionState As SubscriptionStates = SubscriptionStates.notfound
        Private _SubscriptionValidTo As Date
        Private _SubscriptionDaysLeft As Integer
#End Region

#Region " constructors"
        Public Sub New()
        End Sub
        Public Sub New(ByVal user As String, ByVal auth As String)
            _UserName = user
            _UserAuthentication = auth
        End Sub
        ''' <summary>
        ''' Filled from ValidateLoginResponse's text fields; a nil SubscriptionValidTo gives Date's default.
        ''' </summary>
        Friend Sub New(ByVal user As String, ByVal auth As String, ByVal answer As ValidateLoginResponse)
            Me.New(user, auth)
            _LoginState = CInt(answer.LoginStatus)
            _SubscriptionState = CInt(answer.SubscriptionStatus)
            _SubscriptionValidTo = answer.SubscriptionValidTo.GetValueOrDefault
            _SubscriptionDaysLeft = CInt(answer.SubscriptionDaysLeft)
        End Sub
#End Region

#Region " public properties"
        Public Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
            End Set
        End Property
        Public Property UserAuthentication() As String
            Get
                Return _UserAuthentication
            End Get
            Set(ByVal value As String)
                _UserAuthentication = value
            End Set
        End Property
        Public ReadOnly Property LoginState() As LogStates
            Get
                Return _LoginState
            End Get
        End Property
        Public ReadOnly Property SubscriptionState() As SubscriptionStates
            Get
                Return _SubscriptionState
            End Get
        End Property
        Public ReadOnly Property SubscriptionValidTo() As Date
            Get
                Return _SubscriptionValidTo
            End Get
        End Property
        Public ReadOnly Property SubscriptionDaysLeft() As Integer
            Get
                Return _SubscriptionDaysLeft
            End Get
        End Property

        ''' <summary>
        ''' Both user name and authentication are given, so a login request can be sent.
        ''' </summary>
        Public ReadOnly Property LoginDataSet() As Boolean
            Get
                Return UserName <> "" And UserAuthentication <> ""
            End Get
        End Property
        Public ReadOnly Property ValidLogin() As Boolean
            Get
                Return LoginState = LogStates.valid And SubscriptionState = SubscriptionStates.valid
            End Get
        End Property
#End Region
    End Class

#Region " events"
    ''' <summary>
    ''' Raised by InitServiceConnection(True) with whether the portal answered.
    ''' </summary>
    Public Event ServiceAvailable_StatusChanged(ByVal available As Boolean)
#End Region

#Region " private members"
    ''' <summary>
    ''' The version of the portal's interface (the 1.0 of its namespaces), sent as QAV.
    ''' </summary>
    Private Const InterfaceVersion As String = "1"

    '** nlog
    Private logger As Logger = LogManager.GetCurrentClassLogger()
    Private _service As HappyPortalService
    ''' <summary>
    ''' The UI language until InitServiceCulture finds it missing among the portal's languages.
    ''' </summary>
    Private _langCode As String = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
    Private _cultureCount As Integer
    Private _lastRequestFailed As Boolean

    '** proxy settings
    Private _useProxySettings As Boolean
    Private _proxyUrl As String = ""
    Private _proxyUser As String = ""
    Private _proxyPassword As String = ""
#End Region

#Region " constructors"
    Public Sub New()
        _service = New HappyPortalService
        _service.ApplicationPath = AppDomain.CurrentDomain.BaseDirectory
    End Sub
#End Region

#Region " public properties"
    Public ReadOnly Property CultureCount() As Integer
        Get
            Return _cultureCount
        End Get
    End Property
    Public ReadOnly Property LastRequestFailed() As Boolean
        Get
            Return _lastRequestFailed
        End Get
    End Property
    ''' <summary>
    ''' Proxy settings, applied by the next InitServiceConnection. ProxyUrl is "host:port".
    ''' </summary>
    Public Property UseProxySettings() As Boolean
        Get
            Return _useProxySettings
        End Get
        Set(ByVal value As Boolean)
            _useProxySettings = value
        End Set
    End Property
    Public Property ProxyUrl() As String
        Get
            Return _proxyUrl
        End Get
        Set(ByVal value As String)
            _proxyUrl = value
        End Set
    End Property
    Public Property ProxyUser() As String
        Get
            Return _proxyUser
        End Get
        Set(ByVal value As String)
            _proxyUser = value
        End Set
    End Property
    Public Property ProxyPassword() As String
        Get
            Return _proxyPassword
        End Get
        Set(ByVal value As String)
            _proxyPassword = value
        End Set
    End Property
#End Region

#Region " public methods"
    ''' <summary>
    ''' Applies the proxy settings and sends an echo. With notify, ServiceAvailable_StatusChanged
    ''' tells the outcome.
    ''' </summary>
    Public Function InitServiceConnection(ByVal notify As Boolean) As ClientConnectionState
        Dim message As String = "zalmeno.happy " & Date.Now.Ticks
        Dim state As ClientConnectionState = ClientConnectionState.ServiceNotAvailable
        Dim request As New EchoRequest
        Dim answer As EchoResponse

        _lastRequestFailed = False
        Try
            '** proxy with credentials only when a proxy user is given
            If _useProxySettings Then
                Dim proxy As New WebProxy(_proxyUrl)
                If _proxyUser <> "" Then proxy.Credentials = New NetworkCredential(_proxyUser, _proxyPassword)
                _service.Proxy = proxy
            Else
                _service.Proxy = Nothing
            End If

            request.Message = message
            answer = _service.EchoRequest(request)
            If answer IsNot Nothing Then
                If answer.Message = message Then
                    state = ClientConnectionState.ServiceConnected
                Else
                    state = ClientConnectionState.ServiceEchoInvalid
                    _lastRequestFailed = True
                End If
            End If
        Catch ex As Exception
            _lastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
        End Try

        If notify Then RaiseEvent ServiceAvailable_StatusChanged(state = ClientConnectionState.ServiceConnected)
        Return state
    End Function

    ''' <summary>
    ''' Counts the portal's languages and keeps the UI language if the portal has it, else its first.
    ''' </summary>
    Public Sub InitServiceCulture()
        Dim request As New GetLanguageRequest
        Dim languages As Languagies()
        Dim found As Boolean = False
        Dim i As Integer

        _lastRequestFailed = False
        Try
            request.QAV = InterfaceVersion
            languages = _service.GetLanguageRequest(request)
            If languages IsNot Nothing AndAlso languages.Length > 0 Then
                _cultureCount = languages.Length
                For i = 0 To UBound(languages)
                    If languages(i).LangCode = _langCode Then found = True
                Next
                If Not found Then _langCode = languages(0).LangCode
            End If
        Catch ex As Exception
            _lastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
        End Try
    End Sub

    Public Function RequestDeviceState(ByVal serial As String) As DeviceStates
        Dim request As New QueryQBoxStatusRequest

        _lastRequestFailed = False
        Try
            request.QAV = InterfaceVersion
            request.QSerial = serial
            Return CType(CInt(_service.QueryQBoxStatusRequest(request).Status), DeviceStates)
        Catch ex As Exception
            _lastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
            Return DeviceStates.unknown
        End Try
    End Function

    ''' <summary>
    ''' The categories in the order the portal sorts them by sort.
    ''' </summary>
    Public Function RequestCategories(ByVal user As String, ByVal sort As CategoryList.SortByOrder) As CategoryItem()
        Dim request As New GetCategoriesRequest
        Dim answer As Categories()
        Dim items As CategoryItem() = New CategoryItem() {}
        Dim i As Integer

        _lastRequestFailed = False
        Try
            request.QAV = InterfaceVersion
            request.Username = user
            request.LangCode = _langCode
            request.SortBy = CInt(sort).ToString
            answer = _service.GetCategoriesRequest(request)
            '** no answer gives an empty list
            If answer IsNot Nothing Then
                ReDim items(UBound(answer))
                For i = 0 To UBound(answer)
                    items(i) = New CategoryItem(CInt(answer(i).Catnr), CInt(answer(i).Type), answer(i).Name,
                                                CInt(answer(i).SortBy), CInt(answer(i).Index))
                Next
            End If
            Return items
        Catch ex As Exception
            _lastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The therapies of category catnr, as listed (no content yet: ExpectedContentLength tells its size).
    ''' </summary>
    Public Function RequestTherapies(ByVal user As String, ByVal catnr As Integer, ByVal sort As CategoryItem.SortByOrder) As TherapyItem()
        Dim request As New GetTherapiesRequest
        Dim answer As Therapies()
        Dim items As TherapyItem() = New TherapyItem() {}
        Dim i As Integer

        _lastRequestFailed = False
        Try
            request.QAV = InterfaceVersion
            request.Username = user
            request.LangCode = _langCode
            request.Catnr = catnr.ToString
            request.Filter = ""
            request.SortBy = CInt(sort).ToString
            answer = _service.GetTherapiesRequest(request)
            '** no answer gives an empty list
            If answer IsNot Nothing Then
                ReDim items(UBound(answer))
                For i = 0 To UBound(answer)
                    items(i) = New TherapyItem(CInt(answer(i).Thpnr))
                    items(i).CatNumber = CInt(answer(i).Catnr)
                    items(i).Name = answer(i).Name
                    '** without a link the info link stays empty
                    If answer(i).Link IsNot Nothing Then items(i).InfoLink = answer(i).Link
                    items(i).License = CInt(answer(i).Lizenz)
                    items(i).ContentType = CInt(answer(i).Type)
                    items(i).Version = CInt(answer(i).Version)
                    items(i).LaunchDate = answer(i).LaunchDate.GetValueOrDefault
                    items(i).RevisionDate = answer(i).RevisionDate.GetValueOrDefault
                    items(i).ExpectedContentLength = CInt(answer(i).ContentLen)
                    items(i).HitCounter = CInt(answer(i).HitCounter)
                Next
            End If
            Return items
        Catch ex As Exception
            _lastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The program file of therapy thpnr for the box serial; without Content when the portal withholds it.
    ''' </summary>
    Public Function RequestTherapyData(ByVal user As String, ByVal auth As String, ByVal thpnr As Integer, ByVal serial As String) As TherapyData
        Dim request As New GetTherapyRequest
        Dim answer As GetTherapyResponse
        Dim data As New TherapyData

        _lastRequestFailed = False
        Try
            request.QAV = InterfaceVersion
            request.Username = user
            request.Authnr = auth
            request.Thpnr = thpnr.ToString
            request.QSerial = serial
            request.LangCode = _langCode
            answer = _service.GetTherapyRequest(request)
            data.Number = CInt(answer.Thpnr)
            data.Name = answer.Name
            data.ContentType = CInt(answer.Type)
            data.Content = answer.Content
            Return data
        Catch ex As Exception
            _lastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' typ: 0 the master account check, 1 a user's login.
    ''' </summary>
    Public Function RequestLoginStatus(ByVal user As String, ByVal auth As String, ByVal typ As Integer) As UserLogin
        Dim request As New ValidateLoginRequest

        _lastRequestFailed = False
        Try
            request.QAV = InterfaceVersion
            request.Username = user
            request.Authnr = auth
            request.Typ = typ.ToString
            Return New UserLogin(user, auth, _service.ValidateLoginRequest(request))
        Catch ex As Exception
            _lastRequestFailed = True
            logger.DebugException("Service request failed: ", ex)
            Return Nothing
        End Try
    End Function
#End Region
End Class
