''' <summary>
''' Builds a keyed Collection from an array of categories, using each item's Number as a string key.
''' When numbers repeat, only the first item is kept, and a Nothing array gives an empty list.
''' Hitlist, recovery, news and revisions items have their SortBy set to defined, which changes the
''' caller's own objects. Both indexers use 1-based positions or string keys and return Nothing when
''' out of range or not found. Selected keeps a value only if its Number is a key here; otherwise it
''' becomes Nothing. Every assignment raises SelectedCategoryChanged, even when unchanged.
''' DefaultCategory and RecoveryCategory return the first complete or recovery item in insertion
''' order.
''' </summary>
Public Class CategoryList
    Public Enum SortByOrder
        alphabetical = 0
        defined = 1
    End Enum

#Region " private members"
    Private _CategoryList As Collection
    Private _selected As CategoryItem = Nothing
    Private _sortby As SortByOrder
#End Region

#Region " events"
    Public Event SelectedCategoryChanged(ByVal sender As Object, ByVal selectedCategory As CategoryItem)
#End Region

#Region " constructors"
    Public Sub New(ByVal Items As CategoryItem(), ByVal SortOrder As SortByOrder)
        _sortby = SortOrder
        _CategoryList = New Collection
        If Items IsNot Nothing Then
            For i = 0 To UBound(Items)
                If Not (_CategoryList.Contains(CStr(Items(i).Number))) Then
                    If Items(i).Type = CategoryItem.CategoryTypes.hitlist Or Items(i).Type = CategoryItem.CategoryTypes.recovery Or Items(i).Type = CategoryItem.CategoryTypes.news Or Items(i).Type = CategoryItem.CategoryTypes.revisions Then
                        Items(i).SortBy = CategoryItem.SortByOrder.defined
                    End If
                    _CategoryList.Add(Items(i), CStr(Items(i).Number))
                End If
            Next
        End If
    End Sub
#End Region

#Region " properties"
    Public ReadOnly Property Count() As Integer
        Get
            If _CategoryList IsNot Nothing Then
                Return _CategoryList.Count
            Else
                Return 0
            End If
        End Get
    End Property
    Public Property [Selected]() As CategoryItem
        Get
            If _selected IsNot Nothing Then
                Return _selected
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As CategoryItem)
            If value IsNot Nothing Then
                If Me.List(CStr(value.Number)) IsNot Nothing Then
                    _selected = value
                Else
                    _selected = Nothing
                End If
            Else
                _selected = Nothing
            End If
            RaiseEvent SelectedCategoryChanged(Me, _selected)
        End Set
    End Property
    Public ReadOnly Property DefaultCategory() As CategoryItem
        Get
            For i = 1 To Me.Count
                If Me.List(i).Type = CategoryItem.CategoryTypes.complete Then
                    Return Me.List(i)
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property RecoveryCategory() As CategoryItem
        Get
            For i = 1 To Me.Count
                If Me.List(i).Type = CategoryItem.CategoryTypes.recovery Then
                    Return Me.List(i)
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property SortBy() As SortByOrder
        Get
            Return _sortby
        End Get
    End Property

#End Region

    Default Public ReadOnly Property List(ByVal index As Integer) As CategoryItem
        Get
            If _CategoryList IsNot Nothing Then
                If index > 0 And index <= _CategoryList.Count Then
                    Return _CategoryList(index)
                End If
            End If
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property List(ByVal key As String) As CategoryItem
        Get
            If _CategoryList IsNot Nothing Then
                If _CategoryList.Contains(key) Then
                    Return _CategoryList(key)
                End If
            End If
            Return Nothing
        End Get
    End Property

End Class
