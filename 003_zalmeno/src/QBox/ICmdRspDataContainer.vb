' Contract for objects that hold command and response bytes and their data parts, and that convert
' to and from one byte array.
Imports zalmeno.util
Namespace QBox
Public Interface ICmdRspDataContainer

    Property command() As Byte()
    Property response() As Byte()

    Property commandData() As Byte()
    Property responseData() As Byte()

    Function toByteArray() As Byte()
    Function fromByteArray(ByVal b() As Byte) As Integer
    
    ReadOnly Property rawResponse() As Byte()

End Interface
End Namespace
