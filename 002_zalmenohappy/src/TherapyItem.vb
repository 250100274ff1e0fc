''' <summary>
''' Adds catalogue data to TherapyData: category number, license, info link, version, launch and
''' revision dates, hit counter, a device index and an expected content length. The constructor sets
''' the number, an empty name, an undefined content type, an obligatory license, zeroed counters and
''' no content. The category number and expected length keep their default of 0. SampleCount uses
''' the base count once Content holds bytes. Until then it applies the same arithmetic to
''' ExpectedContentLength: a 5ee type gives 1, and otherwise 9104 expected bytes gives
''' (9104−142)/8962 = 1. With no content and an expected length of 0, it returns 0.
''' </summary>
Public Class TherapyItem
    Inherits TherapyData

    Public Enum LicenseType
        free = 0
        obligatory = 1
    End Enum


#Region " private members"
    Private _CatNr As Integer
    Private _License As LicenseType
    Private _InfoLink As String
    Private _Version As Integer
    Private _LaunchDate As Date
    Private _RevisionDate As Date
    Private _HitCounter As Integer
    Private _TherapyIndex As Integer

    Private _expectedContentLength As Integer

#End Region

#Region " contructors"
    Public Sub New(ByVal Number As Integer)
        Me.Number = Number
        Name = ""
        ContentType = ProgramContentType.contentUndefined
        _License = LicenseType.obligatory
        _InfoLink = ""
        _Version = 0
        _LaunchDate = New Date
        _RevisionDate = New Date
        _HitCounter = 0
        _TherapyIndex = 0
        Content = Nothing
    End Sub

#End Region


#Region " public properties"
    Public Property CatNumber() As Integer
        Get
            Return _CatNr
        End Get
        Set(ByVal value As Integer)
            _CatNr = value
        End Set
    End Property
    Public Property License() As LicenseType
        Get
            Return _License
        End Get
        Set(ByVal value As LicenseType)
            _License = value
        End Set
    End Property
    Public Property InfoLink() As String
        Get
            Return _InfoLink
        End Get
        Set(ByVal value As String)
            _InfoLink = value
        End Set
    End Property
    Public Property Version() As Integer
        Get
            Return _Version
        End Get
        Set(ByVal value As Integer)
            _Version = value
        End Set
    End Property
    Public Property LaunchDate() As Date
        Get
            Return _LaunchDate
        End Get
        Set(ByVal value As Date)
            _LaunchDate = value
        End Set
    End Property
    Public Property RevisionDate() As Date
        Get
            Return _RevisionDate
        End Get
        Set(ByVal value As Date)
            _RevisionDate = value
        End Set
    End Property
    Public Property HitCounter() As Integer
        Get
            Return _HitCounter
        End Get
        Set(ByVal value As Integer)
            _HitCounter = value
        End Set
    End Property
    'TO BE USED AS INDEX VALUE OF THE CONCERNING THERAPY WITHIN THE DEVICE
    Public Property Index() As Integer
        Get
            Return _TherapyIndex
        End Get
        Set(ByVal value As Integer)
            _TherapyIndex = value
        End Set
    End Property
    Public Property ExpectedContentLength() As Integer
        Get
            Return _expectedContentLength
        End Get
        Set(ByVal value As Integer)
            _expectedContentLength = value
        End Set
    End Property

#End Region

    Public Overrides ReadOnly Property SampleCount() As Integer
        Get
            If Me.ContentLength > 0 Then
                Return MyBase.SampleCount
            ElseIf Me.ExpectedContentLength > 0 Then
                If Me.ContentType = ProgramContentType.content5ee Then
                    Return 1
                Else
                    Dim SampleLength As Integer = 8962
                    Dim d As Integer = (Me.ExpectedContentLength - SampleHeaderSize5ec)
                    If d > SampleLength Then
                        Return CInt(d / SampleLength)
                    ElseIf d = SampleLength Then
                        Return 1
                    End If
                End If
            End If
            Return 0
        End Get
    End Property
End Class
