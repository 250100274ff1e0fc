''' <summary>
''' Holds a therapy's number, name and raw byte content, and works out the content layout from the
''' byte length. ContentValid treats exactly 9002 bytes as 5ee, and any length where the length
''' minus 142 divides by 8962 as 5ec. It sets ContentType as a side effect. So SampleCount, which
''' checks ContentType, is only right after ContentValid has run or the type was set. If the type is
''' still undefined, SampleCount uses the 5ec arithmetic. For example, 142 + 2×8962 = 18066 bytes
''' gives 5ec with 2 samples. A 142-byte array passes ContentValid but yields 0 samples.
''' </summary>
Public Class TherapyData

    Public Enum ProgramContentType
        contentUndefined = -1
        content5ee = 0
        content5ec = 1
    End Enum
    Public Const SampleHeaderSize5ec = 142
    Public Const sampleHeaderSize5ee = 182
    Public Const SampleSize = 8820

    Private _ThNr As Integer
    Private _contentType As ProgramContentType
    Private _Name As String
    Private _content As Byte()

    Public Property Number() As Integer
        Get
            Return _ThNr
        End Get
        Set(ByVal value As Integer)
            _ThNr = value
        End Set
    End Property
    Public Property ContentType() As ProgramContentType
        Get
            Return _contentType
        End Get
        Set(ByVal value As ProgramContentType)
            _contentType = value
        End Set
    End Property
    Public ReadOnly Property ContentValid() As Boolean
        Get
            If Me.ContentLength > 0 Then
                If Me.ContentLength = 9002 Then
                    Me.ContentType = ProgramContentType.content5ee
                    Return True
                ElseIf (Me.ContentLength - SampleHeaderSize5ec) Mod 8962 = 0 Then
                    Me.ContentType = ProgramContentType.content5ec
                    Return True
                End If
            End If
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property SampleCount() As Integer
        Get
            If Me.ContentLength > 0 Then
                If Me.ContentType = ProgramContentType.content5ee Then
                    Return 1
                Else
                    Dim SampleLength As Integer = 8962
                    Dim d As Integer = (Me.ContentLength - SampleHeaderSize5ec)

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
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public ReadOnly Property ContentLength() As Integer
        Get
            If _content IsNot Nothing Then
                Return _content.Length
            Else
                Return 0
            End If
        End Get
    End Property
    Public Property Content() As Byte()
        Get
            Return _content
        End Get
        Set(ByVal value As Byte())
            _content = value
        End Set
    End Property
    
End Class
