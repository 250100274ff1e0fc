''' <summary>
''' Builds a keyed Collection from an array of therapies, using each item's Number as a string key.
''' When numbers repeat, only the first item is kept. CatNumber is copied from the first stored item
''' at construction and is not checked against the others. It stays 0 when the array is Nothing or
''' empty. No member adds or removes items afterwards. Both indexers use 1-based positions or string
''' keys and return Nothing when the position is out of range or the key is missing.
''' </summary>
Public Class TherapyList

#Region "private members"
    Private _TherapyList As Collection
    Private _CatNr As Integer
#End Region

#Region "constructors"
    Public Sub New(ByVal Items As TherapyItem())
        _TherapyList = New Collection
        If Items IsNot Nothing Then
            For i = 0 To UBound(Items)
                If Not (_TherapyList.Contains(CStr(Items(i).Number))) Then
                    _TherapyList.Add(Items(i), CStr(Items(i).Number))
                End If
            Next
            If Me.List(1) IsNot Nothing Then
                _CatNr = Me.List(1).CatNumber
            End If
        End If
    End Sub
#End Region

#Region "properties"
    Public ReadOnly Property CatNumber() As Integer
        Get
            Return _CatNr
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            If _TherapyList IsNot Nothing Then
                Return _TherapyList.Count
            Else
                Return 0
            End If
        End Get
    End Property
#End Region

    Default Public ReadOnly Property List(ByVal index As Integer) As TherapyItem
        Get
            If _TherapyList IsNot Nothing Then
                If index > 0 And index <= _TherapyList.Count Then
                    Return _TherapyList(index)
                End If
            End If
            Return Nothing
        End Get
    End Property

    Default Public ReadOnly Property List(ByVal key As String) As TherapyItem
        Get
            If _TherapyList IsNot Nothing Then
                If _TherapyList.Contains(key) Then
                    Return _TherapyList(key)
                End If
            End If
            Return Nothing
        End Get
    End Property
End Class
