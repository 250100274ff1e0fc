''' <summary>
''' Holds one category's number, name, position index, type code and sort order in plain mutable
''' fields behind matching properties. The type is kept as an Integer rather than as CategoryTypes,
''' so any integer is accepted and callers compare it against the enum values, as CategoryList does.
''' The one-argument constructor gives an unnamed standard category, sorted alphabetically, at index
''' 0. The five-argument constructor copies every value as given. This class declares its own
''' SortByOrder enum, apart from the one in CategoryList, though both use the same names and
''' numbers.
''' </summary>
Public Class CategoryItem
    Public Enum CategoryTypes
        complete = 0
        standard = 1
        hitlist = 2
        recovery = 3
        news = 4
        revisions = 5
    End Enum
    Public Enum SortByOrder
        alphabetical = 0
        defined = 1
    End Enum

#Region "private members"
    Private _CatNr As Integer
    Private _CatIndex As Integer
    Private _CatName As String
    Private _CatType As Integer
    Private _sortby As SortByOrder
#End Region

#Region "constructors"
    Public Sub New(ByVal Number As Integer)
        _CatNr = Number
        _CatType = CategoryTypes.standard
        _sortby = SortByOrder.alphabetical
        _CatName = ""
        _CatIndex = 0
    End Sub
    Public Sub New(ByVal Number As Integer, ByVal Type As Integer, ByVal Name As String, ByVal SortOrder As SortByOrder, ByVal Index As Integer)
        _CatNr = Number
        _CatType = Type
        _sortby = SortOrder
        _CatName = Name
        _CatIndex = Index
    End Sub
#End Region

#Region " properties"
    Public Property Number() As Integer
        Get
            Return _CatNr
        End Get
        Set(ByVal value As Integer)
            _CatNr = value
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return _CatIndex
        End Get
        Set(ByVal value As Integer)
            _CatIndex = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _CatName
        End Get
        Set(ByVal value As String)
            _CatName = value
        End Set
    End Property
    Public Property Type() As Integer
        Get
            Return _CatType
        End Get
        Set(ByVal value As Integer)
            _CatType = value
        End Set
    End Property
    Public Property SortBy() As SortByOrder
        Get
            Return _sortby
        End Get
        Set(ByVal value As SortByOrder)
            _sortby = value
        End Set
    End Property

#End Region

End Class
