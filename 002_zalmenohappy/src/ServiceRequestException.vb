''' <summary>
''' Exception type that just passes a message, and an optional inner exception, to the matching base
''' Exception constructors.
''' </summary>
Public Class ServiceRequestException
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
