''' <summary>
''' Holds one sample's metadata and data and raises an event when either is replaced.
''' </summary>
Public Class sample
    Dim _meta As New sampleMetaData
    ''' <summary>
    ''' Stays Nothing until set when built without data.
    ''' </summary>
    Dim _sampleData As sampleData = Nothing

    Event SampleDataChanged As EventHandler
    Event MetaDataChanged As EventHandler

    Protected Sub OnSampleDataChanged()
        RaiseEvent SampleDataChanged(Me, New EventArgs)
    End Sub

    Protected Sub OnMetaDataChanged()
        RaiseEvent MetaDataChanged(Me, New EventArgs)
    End Sub

    Protected Sub meta_changed(ByVal sender As Object, ByVal e As EventArgs)
        OnMetaDataChanged()
    End Sub

    Public Sub New()
        AddHandler _meta.Changed, AddressOf meta_changed
    End Sub
    Public Sub New(ByVal meta As sampleMetaData)
        Me.new()
        Me.metaData = meta
    End Sub

    Public Sub New(ByVal meta As sampleMetaData, ByVal data As sampleData)
        Me.New(meta)
        _sampleData = data
    End Sub

    Public Sub New(ByVal meta As sampleMetaData, ByVal data() As Byte)
        Me.New(meta)
        _sampleData = New sampleData(data)
    End Sub

    Public Property metaData() As sampleMetaData
        Get
            Return _meta
        End Get
        Set(ByVal value As sampleMetaData)
            ' The handler moves to the new metadata, so its changes raise MetaDataChanged.
            If _meta IsNot Nothing Then RemoveHandler _meta.Changed, AddressOf meta_changed
            _meta = value
            If _meta IsNot Nothing Then AddHandler _meta.Changed, AddressOf meta_changed
            ' Raised on every assignment, even of the same instance or Nothing.
            OnMetaDataChanged()
        End Set
    End Property

    Public Property sampleData() As sampleData
        Get
            Return _sampleData
        End Get
        Set(ByVal value As sampleData)
            _sampleData = value
            ' Raised on every assignment, even of the same instance or Nothing.
            OnSampleDataChanged()
        End Set
    End Property

End Class
